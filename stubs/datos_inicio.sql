-- Sustituto del programa de la empresa que llena la base central (no es parte de este
-- proyecto): unos pocos datos de arranque para probar el kiosco. Se carga despues de
-- src/esquema.sql, solo cuando la base es nueva.
SET DateStyle = 'ISO, DMY';

INSERT INTO empresa VALUES (1, 'Alimentos del Sur S.A.', 'Av. San Martin 1234, Mendoza', '30-71234567-8', NULL);

-- Tipo 6: reloj de comedor. El 1 es el que nombra el info.cfg por defecto.
INSERT INTO reloj VALUES (1, 1, 'Comedor', 6, NULL);
INSERT INTO reloj VALUES (2, 1, 'Comedor Planta 2', 6, NULL);
INSERT INTO reloj VALUES (3, 1, 'Acceso Principal', 1, NULL);

INSERT INTO parametro_comedor VALUES (1, 1, '03:00', 'S', 'N', 'S', 'S', 'S', 'N', 'S', 'S', 1);

INSERT INTO persona VALUES (1, 1, 'Gomez', 'Juan', '1001', '12345', '12345', NULL);
INSERT INTO persona VALUES (2, 1, 'Perez', 'Maria', '1002', '777', '00777', NULL);
INSERT INTO persona VALUES (3, 1, 'Lopez', 'Carlos', '1003', '4455', '4455', NULL);
INSERT INTO persona VALUES (4, 1, 'Diaz', 'Ana', '1004', '9090', '9090', NULL);

-- id_persona_comedor, id_persona, lista, consumos por dia, ticket, inhibicion, menus por ticket,
-- control de presente
INSERT INTO persona_comedor VALUES (1, 1, 1, 2, 5000, '00:30', 3, 'N', NULL);
INSERT INTO persona_comedor VALUES (2, 2, 2, 3, 1500, '00:00', 5, 'N', NULL);
INSERT INTO persona_comedor VALUES (3, 3, 1, 1, 0, '00:00', 2, 'N', NULL);
INSERT INTO persona_comedor VALUES (4, 4, 1, 1, 2000, '00:00', 2, 'S', NULL);

INSERT INTO menu VALUES (1, 1, '10', 'Menu del dia', 1, 1, '00:00', '23:59', NULL);
INSERT INTO menu VALUES (2, 1, '20', 'Menu ejecutivo', 1, 1, '00:00', '23:59', NULL);
INSERT INTO menu VALUES (3, 1, '30', 'Ensalada', 1, 2, '00:00', '23:59', NULL);
INSERT INTO menu VALUES (4, 1, '40', 'Postre', 2, 2, '00:00', '23:59', NULL);
INSERT INTO menu VALUES (5, 1, '50', 'Gaseosa', 3, 3, '00:00', '23:59', NULL);
INSERT INTO menu VALUES (6, 1, '60', 'Desayuno', 1, 1, '06:00', '10:00', NULL);

INSERT INTO rel_lista_precio_menu VALUES (1, 1, 1200), (1, 2, 2500), (1, 3, 800), (1, 4, 450.5),
    (1, 5, 600), (1, 6, 700), (2, 1, 1000), (2, 2, 2000), (2, 3, 650), (2, 4, 400), (2, 5, 500),
    (2, 6, 550);

INSERT INTO rel_persona_reloj VALUES (1, 1), (2, 1), (2, 2), (3, 2), (4, 1);

-- Carlos Lopez solo puede pedir el menu del dia y la gaseosa.
INSERT INTO rel_persona_comedor_menu VALUES (3, 1), (3, 5);

-- Menu automatico del reloj Comedor: desayuno a la manana, menu del dia el resto; la ensalada de
-- la tarde no se da a quien ya tomo el menu del dia.
INSERT INTO comedor_menu_automatico VALUES (1, 6, 1, '00:00', '10:59', NULL, NULL);
INSERT INTO comedor_menu_automatico VALUES (1, 1, 1, '11:00', '15:59', NULL, NULL);
INSERT INTO comedor_menu_automatico VALUES (1, 3, 1, '16:00', '23:59', 1, NULL);

INSERT INTO huella_persona VALUES (1, 1, 'HUELLA-GOMEZ-INDICE'), (1, 2, 'HUELLA-GOMEZ-PULGAR'),
    (2, 1, 'HUELLA-PEREZ-INDICE');

INSERT INTO dato_permanencia VALUES (2, now(), 'S');
