-- Tables of modImagenes (PostgreSQL). Rerunnable: drops and creates every table.
SET client_min_messages = warning;
-- Each table is named like its class in modEntities and its columns like the class's properties;
-- empty dates are NULL, every row keeps extra values as JSON in "adicional".
DROP TABLE IF EXISTS foto_caracteristica, foto, caracteristica, producto, rubro, proveedor, entidad, tramite, orden, modelo,
    salutacion_linea, salutacion, log, log_categoria, parametro, usuario_autorizado, propiedad_valor CASCADE;

CREATE TABLE rubro (
    id serial PRIMARY KEY,
    cod_bar text NOT NULL DEFAULT '',
    descripcion text NOT NULL DEFAULT '',
    rubro_padre_id integer NOT NULL DEFAULT 0,
    adicional text NOT NULL DEFAULT ''
);

CREATE TABLE proveedor (
    id serial PRIMARY KEY,
    razon_social text NOT NULL DEFAULT '',
    adicional text NOT NULL DEFAULT ''
);

CREATE TABLE producto (
    id serial PRIMARY KEY,
    cod_bar text NOT NULL DEFAULT '',
    descripcion text NOT NULL DEFAULT '',
    rubro_id integer NOT NULL DEFAULT 0,
    marca_id integer NOT NULL DEFAULT 0,
    proveedor_id integer NOT NULL DEFAULT 0,
    cod_proveedor text NOT NULL DEFAULT '',
    precio_vta numeric(14,2) NOT NULL DEFAULT 0,
    adicional text NOT NULL DEFAULT ''
);

CREATE TABLE entidad (
    id serial PRIMARY KEY,
    apellido text NOT NULL DEFAULT '',
    nombre text NOT NULL DEFAULT '',
    nro_documento text NOT NULL DEFAULT '',
    adicional text NOT NULL DEFAULT ''
);

CREATE TABLE tramite (
    id serial PRIMARY KEY,
    numero text NOT NULL DEFAULT '',
    descripcion text NOT NULL DEFAULT '',
    adicional text NOT NULL DEFAULT ''
);

CREATE TABLE orden (
    id serial PRIMARY KEY,
    nro_orden integer NOT NULL DEFAULT 0,
    descripcion text NOT NULL DEFAULT '',
    adicional text NOT NULL DEFAULT ''
);

CREATE TABLE modelo (
    id serial PRIMARY KEY,
    marca text NOT NULL DEFAULT '',
    modelo text NOT NULL DEFAULT '',
    adicional text NOT NULL DEFAULT ''
);

CREATE TABLE salutacion (
    id serial PRIMARY KEY,
    asunto text NOT NULL DEFAULT '',
    salutacion_categoria text NOT NULL DEFAULT '',
    adicional text NOT NULL DEFAULT ''
);

CREATE TABLE salutacion_linea (
    id serial PRIMARY KEY,
    salutacion_id integer NOT NULL DEFAULT 0,
    cliente_id integer NOT NULL DEFAULT 0,
    adicional text NOT NULL DEFAULT ''
);

CREATE TABLE caracteristica (
    id serial PRIMARY KEY,
    tipo text NOT NULL DEFAULT '',
    descripcion text NOT NULL DEFAULT '',
    cardinalidad text NOT NULL DEFAULT '',
    orden integer NOT NULL DEFAULT 0,
    color text NOT NULL DEFAULT '',
    imagen bytea,
    baja boolean NOT NULL DEFAULT false,
    recordatorio integer NOT NULL DEFAULT 0,
    autorizacion boolean NOT NULL DEFAULT false,
    grupo text NOT NULL DEFAULT '',
    caracteristica_relacionada_id integer NOT NULL DEFAULT 0,
    esprecargadasistema boolean NOT NULL DEFAULT false,
    adicional text NOT NULL DEFAULT ''
);

-- foto: the picture; archivo: the file itself (both NULL when USA WEBSERVICE FOTOS is 1).
CREATE TABLE foto (
    id serial PRIMARY KEY,
    foto bytea,
    archivo bytea,
    hash text NOT NULL DEFAULT '',
    alto integer NOT NULL DEFAULT 0,
    ancho integer NOT NULL DEFAULT 0,
    nro_orden integer NOT NULL DEFAULT 0,
    observacion text NOT NULL DEFAULT '',
    fecha_alta timestamp,
    fecha_baja timestamp,
    conciliado boolean NOT NULL DEFAULT false,
    json text NOT NULL DEFAULT '',
    producto_id integer NOT NULL DEFAULT 0,
    rubro_id integer NOT NULL DEFAULT 0,
    entidad_id integer NOT NULL DEFAULT 0,
    orden_id integer NOT NULL DEFAULT 0,
    tramite_id integer NOT NULL DEFAULT 0,
    salutacion_id integer NOT NULL DEFAULT 0,
    modelo_id integer NOT NULL DEFAULT 0,
    adicional text NOT NULL DEFAULT ''
);
CREATE INDEX foto_producto ON foto (producto_id);
CREATE INDEX foto_hash ON foto (hash);

CREATE TABLE foto_caracteristica (
    id serial PRIMARY KEY,
    foto_id integer NOT NULL REFERENCES foto (id) ON DELETE CASCADE,
    caracteristica_id integer NOT NULL DEFAULT 0,
    adicional text NOT NULL DEFAULT ''
);
CREATE INDEX foto_caracteristica_foto ON foto_caracteristica (foto_id);

CREATE TABLE log_categoria (
    id serial PRIMARY KEY,
    nombre text NOT NULL UNIQUE,
    titulos text NOT NULL DEFAULT '',
    propiedades text NOT NULL DEFAULT '',
    adicional text NOT NULL DEFAULT ''
);

CREATE TABLE log (
    id serial PRIMARY KEY,
    categoria text NOT NULL DEFAULT '',
    tabla text NOT NULL DEFAULT '',
    detalle text NOT NULL DEFAULT '',
    usuario text NOT NULL DEFAULT '',
    fecha_hora timestamp,
    adicional text NOT NULL DEFAULT ''
);

CREATE TABLE parametro (
    id serial PRIMARY KEY,
    nombre text NOT NULL UNIQUE,
    valor text NOT NULL DEFAULT '',
    descripcion text NOT NULL DEFAULT '',
    acceso integer NOT NULL DEFAULT 0,
    grupo text NOT NULL DEFAULT '',
    adicional text NOT NULL DEFAULT ''
);

CREATE TABLE usuario_autorizado (
    id serial PRIMARY KEY,
    usuario text NOT NULL,
    nombre text NOT NULL,
    descripcion text NOT NULL DEFAULT '',
    acceso integer NOT NULL DEFAULT 0,
    autorizado boolean NOT NULL DEFAULT false,
    adicional text NOT NULL DEFAULT '',
    UNIQUE (usuario, nombre)
);

CREATE TABLE propiedad_valor (
    id serial PRIMARY KEY,
    propiedad text NOT NULL DEFAULT '',
    valor text NOT NULL DEFAULT '',
    adicional text NOT NULL DEFAULT ''
);
