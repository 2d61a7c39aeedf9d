-- modEntities: the tables modFiscal reads or writes, and ARCA's reference codes it looks up.
-- Load into an empty database: mysql -uroot modfiscal < modEntities/schema.sql
SET NAMES utf8mb4;

-- Settings of the sales program; parametro.GetValor adds a missing one with its default.
CREATE TABLE parametro (
  id          INT AUTO_INCREMENT PRIMARY KEY,
  nombre      VARCHAR(100) NOT NULL UNIQUE,
  valor       TEXT NOT NULL,
  descripcion TEXT NOT NULL,
  acceso      INT NOT NULL DEFAULT 0,
  modulo      VARCHAR(50) NOT NULL DEFAULT ''
);

-- People and companies; a client is a cliente row tied to its entidad.
CREATE TABLE entidad (
  id             INT AUTO_INCREMENT PRIMARY KEY,
  apellido       VARCHAR(100) NOT NULL DEFAULT '',
  nombre         VARCHAR(100) NOT NULL DEFAULT '',
  tipo_documento VARCHAR(30) NOT NULL DEFAULT '',
  nro_documento  VARCHAR(20) NOT NULL DEFAULT '',
  cuil           VARCHAR(20) NOT NULL DEFAULT '',
  iva            VARCHAR(50) NOT NULL DEFAULT '',
  domicilio      VARCHAR(200) NOT NULL DEFAULT '',
  adicionales    TEXT NOT NULL DEFAULT ''
);

CREATE TABLE cliente (
  id         INT AUTO_INCREMENT PRIMARY KEY,
  entidad_id INT NOT NULL,
  FOREIGN KEY (entidad_id) REFERENCES entidad (id)
);

-- Bank accounts; the first one of the branch's entity is the CBU of an FCE.
CREATE TABLE entidad_cuenta (
  id         INT AUTO_INCREMENT PRIMARY KEY,
  entidad_id INT NOT NULL,
  cbu        VARCHAR(22) NOT NULL,
  FOREIGN KEY (entidad_id) REFERENCES entidad (id)
);

-- Signing certificates (PKCS#12) of the company or of a point of sale.
CREATE TABLE certificado (
  id      INT AUTO_INCREMENT PRIMARY KEY,
  archivo LONGBLOB
);

-- Invoices and notes; the electronic voucher data go in fe_request, fe_response and adicionales.
CREATE TABLE factura (
  id           INT AUTO_INCREMENT PRIMARY KEY,
  pto_vta_id   INT NOT NULL DEFAULT 0,
  cliente_id   INT NOT NULL DEFAULT 0,
  tipo         VARCHAR(5) NOT NULL DEFAULT '',
  tipo_factura VARCHAR(30) NOT NULL DEFAULT '',
  nro_factura  VARCHAR(20) NOT NULL DEFAULT '',
  fecha        DATE NOT NULL,
  vencimiento  DATE NOT NULL,
  observacion  TEXT NOT NULL DEFAULT '',
  conciliado   TINYINT(1) NOT NULL DEFAULT 0,
  fe_request   TEXT NOT NULL DEFAULT '',
  fe_response  TEXT NOT NULL DEFAULT '',
  adicionales  TEXT NOT NULL DEFAULT ''
);

-- ARCA's code tables: table name, ARCA's code and description, and adicionales (key=value
-- lines) that tie each code to the program's own values.
CREATE TABLE afip_tablas (
  id          INT AUTO_INCREMENT PRIMARY KEY,
  nombre      VARCHAR(50) NOT NULL,
  codigo      VARCHAR(20) NOT NULL,
  descripcion VARCHAR(255) NOT NULL DEFAULT '',
  adicionales TEXT NOT NULL DEFAULT ''
);

INSERT INTO afip_tablas (nombre, codigo, descripcion, adicionales) VALUES
-- IVA rates (valor: the rate in %)
('ALICUOTAS', '3', '0%',    'valor=0'),
('ALICUOTAS', '4', '10.5%', 'valor=10.5'),
('ALICUOTAS', '5', '21%',   'valor=21'),
('ALICUOTAS', '6', '27%',   'valor=27'),
('ALICUOTAS', '8', '5%',    'valor=5'),
('ALICUOTAS', '9', '2.5%',  'valor=2.5'),
-- Voucher types by operation (tipo_factura) and letter (tipo)
('COMPROBANTES_VENTAS', '1',  'Factura A',         'tipo_factura=VENTA\ntipo=A'),
('COMPROBANTES_VENTAS', '2',  'Nota de Débito A',  'tipo_factura=NOTA DE DEBITO\ntipo=A'),
('COMPROBANTES_VENTAS', '3',  'Nota de Crédito A', 'tipo_factura=NOTA DE CREDITO\ntipo=A'),
('COMPROBANTES_VENTAS', '4',  'Recibo A',          'tipo_factura=RECIBO\ntipo=A'),
('COMPROBANTES_VENTAS', '6',  'Factura B',         'tipo_factura=VENTA\ntipo=B'),
('COMPROBANTES_VENTAS', '7',  'Nota de Débito B',  'tipo_factura=NOTA DE DEBITO\ntipo=B'),
('COMPROBANTES_VENTAS', '8',  'Nota de Crédito B', 'tipo_factura=NOTA DE CREDITO\ntipo=B'),
('COMPROBANTES_VENTAS', '9',  'Recibo B',          'tipo_factura=RECIBO\ntipo=B'),
('COMPROBANTES_VENTAS', '11', 'Factura C',         'tipo_factura=VENTA\ntipo=C'),
('COMPROBANTES_VENTAS', '12', 'Nota de Débito C',  'tipo_factura=NOTA DE DEBITO\ntipo=C'),
('COMPROBANTES_VENTAS', '13', 'Nota de Crédito C', 'tipo_factura=NOTA DE CREDITO\ntipo=C'),
('COMPROBANTES_VENTAS', '15', 'Recibo C',          'tipo_factura=RECIBO\ntipo=C'),
('COMPROBANTES_VENTAS', '51', 'Factura M',         'tipo_factura=VENTA\ntipo=M'),
('COMPROBANTES_VENTAS', '52', 'Nota de Débito M',  'tipo_factura=NOTA DE DEBITO\ntipo=M'),
('COMPROBANTES_VENTAS', '53', 'Nota de Crédito M', 'tipo_factura=NOTA DE CREDITO\ntipo=M'),
('COMPROBANTES_VENTAS', '54', 'Recibo M',          'tipo_factura=RECIBO\ntipo=M'),
-- Facturas de Crédito Electrónica MiPyMEs
('COMPROBANTES_VENTAS_FCE', '201', 'Factura de Crédito electrónica MiPyMEs (FCE) A',     'tipo_factura=VENTA\ntipo=A'),
('COMPROBANTES_VENTAS_FCE', '202', 'Nota de Débito electrónica MiPyMEs (FCE) A',         'tipo_factura=NOTA DE DEBITO\ntipo=A'),
('COMPROBANTES_VENTAS_FCE', '203', 'Nota de Crédito electrónica MiPyMEs (FCE) A',        'tipo_factura=NOTA DE CREDITO\ntipo=A'),
('COMPROBANTES_VENTAS_FCE', '206', 'Factura de Crédito electrónica MiPyMEs (FCE) B',     'tipo_factura=VENTA\ntipo=B'),
('COMPROBANTES_VENTAS_FCE', '207', 'Nota de Débito electrónica MiPyMEs (FCE) B',         'tipo_factura=NOTA DE DEBITO\ntipo=B'),
('COMPROBANTES_VENTAS_FCE', '208', 'Nota de Crédito electrónica MiPyMEs (FCE) B',        'tipo_factura=NOTA DE CREDITO\ntipo=B'),
('COMPROBANTES_VENTAS_FCE', '211', 'Factura de Crédito electrónica MiPyMEs (FCE) C',     'tipo_factura=VENTA\ntipo=C'),
('COMPROBANTES_VENTAS_FCE', '212', 'Nota de Débito electrónica MiPyMEs (FCE) C',         'tipo_factura=NOTA DE DEBITO\ntipo=C'),
('COMPROBANTES_VENTAS_FCE', '213', 'Nota de Crédito electrónica MiPyMEs (FCE) C',        'tipo_factura=NOTA DE CREDITO\ntipo=C'),
-- Document types (TIPO_DOCUMENTO: the program's name for it)
('DOCUMENTOS', '80', 'CUIT',          'TIPO_DOCUMENTO=CUIT'),
('DOCUMENTOS', '86', 'CUIL',          'TIPO_DOCUMENTO=CUIL'),
('DOCUMENTOS', '87', 'CDI',           'TIPO_DOCUMENTO=CDI'),
('DOCUMENTOS', '89', 'LE',            'TIPO_DOCUMENTO=L.E'),
('DOCUMENTOS', '90', 'LC',            'TIPO_DOCUMENTO=L.C'),
('DOCUMENTOS', '91', 'CI Extranjera', 'TIPO_DOCUMENTO=CI Extranjera'),
('DOCUMENTOS', '94', 'Pasaporte',     'TIPO_DOCUMENTO=Pasaporte'),
('DOCUMENTOS', '96', 'DNI',           'TIPO_DOCUMENTO=D.N.I.'),
('DOCUMENTOS', '99', 'Sin identificar/venta global diaria', 'TIPO_DOCUMENTO=CONSUMIDOR FINAL'),
-- Units of measure (magnitud: the product's unit)
('UNIDADES', '1',  'kilogramos',         'magnitud=KILOGRAMO'),
('UNIDADES', '2',  'metros',             'magnitud=METRO'),
('UNIDADES', '3',  'metros cuadrados',   'magnitud=METRO CUADRADO'),
('UNIDADES', '4',  'metros cúbicos',     'magnitud=METRO CUBICO'),
('UNIDADES', '5',  'litros',             'magnitud=LITRO'),
('UNIDADES', '7',  'unidades',           'magnitud=UNIDAD'),
('UNIDADES', '8',  'pares',              'magnitud=PAR'),
('UNIDADES', '9',  'docenas',            'magnitud=DOCENA'),
('UNIDADES', '14', 'gramos',             'magnitud=GRAMO'),
('UNIDADES', '29', 'toneladas',          'magnitud=TONELADA'),
('UNIDADES', '47', 'mililitros',         'magnitud=MILILITRO'),
('UNIDADES', '98', 'otras unidades',     'magnitud=OTRAS'),
('UNIDADES', '99', 'bonificación',       'magnitud=BONIFICACION'),
-- Currencies (TABLA/ID: the program's moneda row)
('MONEDAS', 'PES', 'Pesos Argentinos',     'TABLA=MONEDA\nID=1'),
('MONEDAS', 'DOL', 'Dólar Estadounidense', 'TABLA=MONEDA\nID=2'),
('MONEDAS', '060', 'Euro',                 'TABLA=MONEDA\nID=3'),
('MONEDAS', '012', 'Real',                 'TABLA=MONEDA\nID=4'),
-- Other taxes (impuesto: the program's name; SUNTUARIO and PERCEPCION IIBB are read by afip_tablas.getCodigo)
('OTROS_TRIBUTOS', '1',  'Impuestos nacionales',                 'impuesto=NACIONALES'),
('OTROS_TRIBUTOS', '2',  'Impuestos provinciales',               'impuesto=PROVINCIALES'),
('OTROS_TRIBUTOS', '3',  'Impuestos municipales',                'impuesto=MUNICIPALES'),
('OTROS_TRIBUTOS', '4',  'Impuestos Internos',                   'impuesto=SUNTUARIO'),
('OTROS_TRIBUTOS', '5',  'IIBB',                                 'impuesto=IIBB'),
('OTROS_TRIBUTOS', '6',  'Percepción de IVA',                    'impuesto=PERCEPCION IVA'),
('OTROS_TRIBUTOS', '7',  'Percepción de IIBB',                   'impuesto=PERCEPCION IIBB'),
('OTROS_TRIBUTOS', '8',  'Percepciones por Impuestos Municipales', 'impuesto=PERCEPCION MUNICIPAL'),
('OTROS_TRIBUTOS', '9',  'Otras Percepciones',                   'impuesto=OTRAS PERCEPCIONES'),
('OTROS_TRIBUTOS', '13', 'Percepción de IVA a no Categorizado',  'impuesto=PERCEPCION IVA NO CATEGORIZADO'),
('OTROS_TRIBUTOS', '99', 'Otros',                                'impuesto=OTROS'),
-- Optional data of an FCE (nombre: the program's name; FCE TRANSMISION holds the value sent in 27)
('TIPOS_DATO_OPCIONAL', '2101', 'Factura de Crédito Electrónica MiPyMEs (FCE) - CBU del Emisor',       'nombre=FCE CBU EMISOR'),
('TIPOS_DATO_OPCIONAL', '2102', 'Factura de Crédito Electrónica MiPyMEs (FCE) - Alias del Emisor',     'nombre=FCE ALIAS EMISOR'),
('TIPOS_DATO_OPCIONAL', '22',   'Factura de Crédito Electrónica MiPyMEs (FCE) - Anulación',            'nombre=FCE ANULACION'),
('TIPOS_DATO_OPCIONAL', '23',   'Factura de Crédito Electrónica MiPyMEs (FCE) - Referencia Comercial', 'nombre=FCE REF COMERCIAL'),
('TIPOS_DATO_OPCIONAL', '27',   'Factura de Crédito Electrónica MiPyMEs (FCE) - Transferencia',        'nombre=FCE TRANSFERENCIA'),
('TIPOS_DATO_OPCIONAL', 'SCA',  'Transferencia al Sistema de Circulación Abierta',                     'nombre=FCE TRANSMISION');
