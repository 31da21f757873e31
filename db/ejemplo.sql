-- Sample rows that the example opens (run after esquema.sql). The user "admin" is the administrator:
-- it holds every authorization the module asks for (usuario_autorizado below).
SET client_min_messages = warning;

INSERT INTO rubro (id, cod_bar, descripcion, rubro_padre_id) VALUES
    (1, 'R01', 'ALIMENTOS', 0),
    (2, 'R02', 'GALLETITAS', 1);

INSERT INTO proveedor (id, razon_social) VALUES (1, 'DISTRIBUIDORA DEL SUR');

INSERT INTO producto (id, cod_bar, descripcion, rubro_id, marca_id, proveedor_id, cod_proveedor, precio_vta) VALUES
    (1, 'P001', 'GALLETITAS DE AGUA', 2, 1, 1, 'PROV-001', 150),
    (2, 'P002', 'GALLETITAS DULCES', 2, 1, 1, 'PROV-002', 180),
    (3, 'P003', 'ACEITE DE GIRASOL', 1, 2, 1, 'PROV-003', 900);

INSERT INTO entidad (id, apellido, nombre, nro_documento) VALUES (1, 'PEREZ', 'JUAN', '30111222');

INSERT INTO tramite (id, numero, descripcion) VALUES (1, 'T-0001', 'ALTA DE CLIENTE');

INSERT INTO orden (id, nro_orden, descripcion) VALUES (1, 1001, 'REPARACION');

INSERT INTO caracteristica (id, tipo, descripcion, cardinalidad, orden, adicional) VALUES
    (1, 'IMAGEN.CALIDAD', 'ALTA', 'UNO', 1, ''),
    (2, 'IMAGEN.CALIDAD', 'BAJA', 'UNO', 2, ''),
    (3, 'IMAGEN.CATEGORIA', 'FRENTE', 'CERO O UNO', 1,
        '{"campo_color":"Color","orden_campo_color":"1","tipo_campo_color":"TEXTO","enumerado_campo_color":"",'
        '"campo_peso":"Peso (g)","orden_campo_peso":"2","tipo_campo_peso":"NUMERO","enumerado_campo_peso":"",'
        '"campo_estado":"Estado","orden_campo_estado":"3","tipo_campo_estado":"ENUMERADO","enumerado_campo_estado":"NUEVO|USADO",'
        '"detalle":"Vista principal del producto"}'),
    (4, 'IMAGEN.CATEGORIA', 'DORSO', 'CERO O UNO', 2, ''),
    (5, 'DOCUMENTO CLIENTE', 'DNI FRENTE', 'UNO', 1, ''),
    (6, 'DOCUMENTO CLIENTE', 'DNI DORSO', 'UNO', 2, ''),
    (7, 'TRAMITE', 'FORMULARIO', 'UNO', 1, ''),
    (8, 'TRAMITE', 'COMPROBANTE', 'UNO', 2, ''),
    (9, 'ORDEN.CARACTERISTICA', 'ANTES', 'UNO', 1, ''),
    (10, 'ORDEN.CARACTERISTICA', 'DESPUES', 'UNO', 2, '');

INSERT INTO salutacion (id, asunto, salutacion_categoria) VALUES (1, 'FELIZ CUMPLEAÑOS', 'CUMPLEAÑOS');
-- Line 1 is the client's (rendered with the client's values); line 2 has no client (the template is edited with it).
INSERT INTO salutacion_linea (id, salutacion_id, cliente_id) VALUES (1, 1, 1), (2, 1, 0);

-- 1: the greeting's template (one variable placed), 2: a photo of P001, 3: a document of the client,
-- 4: a document of the procedure, 5: a photo of the work order.
INSERT INTO foto (id, foto, archivo, hash, alto, ancho, nro_orden, observacion, fecha_alta, json, producto_id, entidad_id, salutacion_id, adicional) VALUES
    (1, decode('iVBORw0KGgoAAAANSUhEUgAAAUAAAADICAYAAACZBDirAAAABGdBTUEAALGPC/xhBQAAAAFzUkdCAK7OHOkAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAqlJREFUeJzt1DEBACAMwDDAv0icDBkcTRT06p65swCCzu8AgF8MEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAg6wEYugVtaAesPgAAAABJRU5ErkJggg==', 'base64'), decode('iVBORw0KGgoAAAANSUhEUgAAAUAAAADICAYAAACZBDirAAAABGdBTUEAALGPC/xhBQAAAAFzUkdCAK7OHOkAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAqlJREFUeJzt1DEBACAMwDDAv0icDBkcTRT06p65swCCzu8AgF8MEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAgywCBLAMEsgwQyDJAIMsAgSwDBLIMEMgyQCDLAIEsAwSyDBDIMkAg6wEYugVtaAesPgAAAABJRU5ErkJggg==', 'base64'), '-186122232', 200, 320, 1, '', LOCALTIMESTAMP,
        '[{"x":20,"y":20,"nombreVariable":"NOMBRE Y APELLIDO","font_size":14,"fontfamily":"Arial","font_bold":true,"font_italic":false,"font_underline":false,"font_color":-16777216,"alienacion":null}]',
        0, 0, 1, '{"NOMBRE":"plantilla.png","PATH":"/sample"}'),
    (2, decode('iVBORw0KGgoAAAANSUhEUgAAAHgAAABaCAYAAABzAJLvAAAABGdBTUEAALGPC/xhBQAAAAFzUkdCAK7OHOkAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAO9JREFUeJzt0QEJwCAAAMG5/lXsYwJruBRDeO4SPPyYa5+HrPd2AP8yOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI77AItKBB7426+FAAAAAElFTkSuQmCC', 'base64'), decode('iVBORw0KGgoAAAANSUhEUgAAAHgAAABaCAYAAABzAJLvAAAABGdBTUEAALGPC/xhBQAAAAFzUkdCAK7OHOkAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAO9JREFUeJzt0QEJwCAAAMG5/lXsYwJruBRDeO4SPPyYa5+HrPd2AP8yOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI77AItKBB7426+FAAAAAElFTkSuQmCC', 'base64'), '-498860024', 90, 120, 1, 'frente', LOCALTIMESTAMP, '', 1, 0, 0, '{"NOMBRE":"P001_frente.png","PATH":"/sample"}'),
    (3, decode('iVBORw0KGgoAAAANSUhEUgAAAHgAAABaCAYAAABzAJLvAAAABGdBTUEAALGPC/xhBQAAAAFzUkdCAK7OHOkAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAO9JREFUeJzt0QEJwCAAAMG5/lXsYwJruBRDeO4SPPyYa5+HrPd2AP8yOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI77AItKBB7426+FAAAAAElFTkSuQmCC', 'base64'), decode('iVBORw0KGgoAAAANSUhEUgAAAHgAAABaCAYAAABzAJLvAAAABGdBTUEAALGPC/xhBQAAAAFzUkdCAK7OHOkAAAAgY0hSTQAAeiYAAICEAAD6AAAAgOgAAHUwAADqYAAAOpgAABdwnLpRPAAAAO9JREFUeJzt0QEJwCAAAMG5/lXsYwJruBRDeO4SPPyYa5+HrPd2AP8yOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI4zOM7gOIPjDI77AItKBB7426+FAAAAAElFTkSuQmCC', 'base64'), '-498860024', 90, 120, 1, '', LOCALTIMESTAMP, '', 0, 1, 0, '{"NOMBRE":"30111222_dni.png","PATH":"/sample"}');
UPDATE foto SET conciliado = true WHERE id = 3;
INSERT INTO foto (id, foto, archivo, hash, alto, ancho, nro_orden, fecha_alta, tramite_id, orden_id, adicional)
    SELECT 4, foto, archivo, hash, alto, ancho, 1, LOCALTIMESTAMP, 1, 0, '{"NOMBRE":"formulario.png","PATH":"/sample"}' FROM foto WHERE id = 2
    UNION ALL
    SELECT 5, foto, archivo, hash, alto, ancho, 1, LOCALTIMESTAMP, 0, 1, '{"NOMBRE":"antes.png","PATH":"/sample"}' FROM foto WHERE id = 2;

INSERT INTO foto_caracteristica (foto_id, caracteristica_id, adicional) VALUES
    (2, 1, ''),
    (2, 3, '{"campo_color":"AZUL","campo_peso":"250","campo_estado":"NUEVO"}'),
    (3, 5, ''),
    (4, 7, ''),
    (5, 9, '');

INSERT INTO usuario_autorizado (usuario, nombre, descripcion, autorizado) VALUES
    ('admin', 'EXPORTAR IMAGENES PRODUCTOS', 'Exportar las imágenes de los productos.', true),
    ('admin', 'OPERAR IMAGENES ORDENES DE TRABAJO', 'Cargar y modificar las imágenes de las órdenes de trabajo.', true),
    ('admin', 'MODIFICAR CARACTERISTICAS DE CLIENTE', 'Permite al usuario cargar o modificar las características de un cliente.', true);

-- Rows above carry their ids; the sequences go on after them.
DO $$ DECLARE t text; BEGIN
    FOREACH t IN ARRAY ARRAY['rubro', 'proveedor', 'producto', 'entidad', 'tramite', 'orden', 'caracteristica', 'salutacion', 'salutacion_linea', 'foto'] LOOP
        EXECUTE format('SELECT setval(pg_get_serial_sequence(%L, ''id''), (SELECT max(id) FROM %I))', t, t);
    END LOOP;
END $$;
