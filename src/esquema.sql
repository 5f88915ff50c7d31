-- Esquema de la base central del comedor (PostgreSQL): las tablas y columnas que usa el SQL del
-- programa. Las horas se guardan como texto "HH:mm" (fHoraStrInt recibe un String) y los
-- indicadores S/N como un caracter no nulo, salvo control_menus_consumo, que el codigo controla
-- contra NULL. El programa envia fechas como '15/12/2026 03:00': DateStyle ISO, DMY.
DO $$ BEGIN
    EXECUTE format('ALTER DATABASE %I SET DateStyle = %L', current_database(), 'ISO, DMY');
END $$;
SET DateStyle = 'ISO, DMY';

CREATE TABLE empresa (
    id_empresa integer PRIMARY KEY,
    razon_social varchar(100) NOT NULL,
    domicilio varchar(100) NOT NULL,
    cuit varchar(20) NOT NULL,
    fecha_baja timestamp
);

CREATE TABLE reloj (
    id_reloj integer PRIMARY KEY,
    id_empresa integer NOT NULL REFERENCES empresa,
    descripcion varchar(100) NOT NULL,
    id_tipo_reloj integer NOT NULL,
    fecha_baja timestamp
);

CREATE TABLE parametro_comedor (
    id_parametro_comedor integer PRIMARY KEY,
    id_empresa integer NOT NULL REFERENCES empresa,
    corte_dia varchar(5) NOT NULL,
    control_inhibicion_persona char(1) NOT NULL DEFAULT 'N',
    control_horario_persona char(1) NOT NULL DEFAULT 'N',
    control_consumos_persona char(1) NOT NULL DEFAULT 'N',
    control_consumos_menu char(1) NOT NULL DEFAULT 'N',
    control_horario_menu char(1) NOT NULL DEFAULT 'N',
    emision_automatica char(1) NOT NULL DEFAULT 'N',
    control_menus_consumo char(1),
    control_presente char(1) NOT NULL DEFAULT 'N',
    dia_inicio_cierre integer NOT NULL DEFAULT 0
);

CREATE TABLE persona (
    id_persona integer PRIMARY KEY,
    id_empresa integer NOT NULL REFERENCES empresa,
    apellido varchar(60) NOT NULL,
    nombre varchar(60) NOT NULL,
    legajo varchar(20) NOT NULL,
    tarjeta varchar(20),
    tarjeta_zk varchar(20),
    fecha_baja timestamp
);

CREATE TABLE persona_comedor (
    id_persona_comedor integer PRIMARY KEY,
    id_persona integer NOT NULL REFERENCES persona,
    id_lista_precio integer NOT NULL,
    cantidad_consumo_por_dia integer NOT NULL,
    ticket_comida numeric(12,2) NOT NULL DEFAULT 0,
    tiempo_inhibicion varchar(5) NOT NULL DEFAULT '00:00',
    menu_por_consumo integer,
    control_presente char(1) NOT NULL DEFAULT 'N',
    fecha_baja timestamp
);

CREATE TABLE menu (
    id_menu integer PRIMARY KEY,
    id_empresa integer NOT NULL REFERENCES empresa,
    codigo varchar(10) NOT NULL,
    descripcion varchar(60) NOT NULL,
    cantidad_por_consumo integer NOT NULL,
    cantidad_por_dia integer NOT NULL,
    hora_desde varchar(5) NOT NULL,
    hora_hasta varchar(5) NOT NULL,
    fecha_baja timestamp
);

CREATE TABLE rel_lista_precio_menu (
    id_lista_precio integer NOT NULL,
    id_menu integer NOT NULL REFERENCES menu,
    precio numeric(12,2) NOT NULL,
    PRIMARY KEY (id_lista_precio, id_menu)
);

CREATE TABLE rel_persona_reloj (
    id_persona integer NOT NULL REFERENCES persona,
    id_reloj integer NOT NULL REFERENCES reloj,
    PRIMARY KEY (id_persona, id_reloj)
);

CREATE TABLE rel_persona_comedor_menu (
    id_persona_comedor integer NOT NULL REFERENCES persona_comedor,
    id_menu integer NOT NULL REFERENCES menu,
    PRIMARY KEY (id_persona_comedor, id_menu)
);

CREATE TABLE comedor_menu_automatico (
    id_reloj integer NOT NULL REFERENCES reloj,
    id_menu integer NOT NULL REFERENCES menu,
    cantidad integer NOT NULL,
    hora_desde varchar(5) NOT NULL,
    hora_hasta varchar(5) NOT NULL,
    id_menu_excluyente integer REFERENCES menu,
    fecha_baja timestamp
);

CREATE TABLE consumo_persona (
    id_consumo integer PRIMARY KEY,
    id_persona integer NOT NULL REFERENCES persona,
    fecha timestamp NOT NULL,
    id_reloj integer NOT NULL REFERENCES reloj,
    cancelado char(1) NOT NULL DEFAULT 'N'
);

CREATE TABLE consumo_menu (
    id_consumo integer NOT NULL REFERENCES consumo_persona,
    id_menu integer NOT NULL REFERENCES menu,
    cantidad integer NOT NULL,
    valor_unitario numeric(12,2) NOT NULL
);

CREATE TABLE huella_persona (
    id_persona integer NOT NULL REFERENCES persona,
    dedo integer NOT NULL,
    huella varchar(2000) NOT NULL,
    PRIMARY KEY (id_persona, dedo)
);

CREATE TABLE dato_permanencia (
    id_persona integer NOT NULL REFERENCES persona,
    fecha_ingreso timestamp NOT NULL,
    presente char(1) NOT NULL
);
