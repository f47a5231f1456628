CREATE TABLE FormControles (IdForm INTEGER NOT NULL, Nivel INTEGER NOT NULL DEFAULT 0, TipoControl TEXT NOT NULL, campo TEXT NOT NULL DEFAULT '', label TEXT NOT NULL DEFAULT '', orden INTEGER NOT NULL DEFAULT 0, posleft INTEGER NOT NULL DEFAULT 0, postop INTEGER NOT NULL DEFAULT 0, poswidth INTEGER NOT NULL DEFAULT 100, posheight INTEGER NOT NULL DEFAULT 0, posmaxlen INTEGER NOT NULL DEFAULT 0, ismascara TEXT NOT NULL DEFAULT '', posalig TEXT NOT NULL DEFAULT 'I', isreq INTEGER NOT NULL DEFAULT 0, isreadonly INTEGER NOT NULL DEFAULT 0, isclave INTEGER NOT NULL DEFAULT 0, radvalor INTEGER NOT NULL DEFAULT 0, leftlabel INTEGER NOT NULL DEFAULT 10, page INTEGER NOT NULL DEFAULT 2, ev_pre INTEGER NOT NULL DEFAULT 0, ev_post INTEGER NOT NULL DEFAULT 0);
CREATE TABLE FormGrillas (IdForm INTEGER NOT NULL, Nivel INTEGER NOT NULL DEFAULT 0, Consulta TEXT NOT NULL, Tabla TEXT NOT NULL DEFAULT '', PRIMARY KEY (IdForm, Nivel));
CREATE TABLE VistasLlave (Id INTEGER PRIMARY KEY AUTOINCREMENT, Llave TEXT NOT NULL UNIQUE);
CREATE TABLE VistasCab (Id INTEGER PRIMARY KEY AUTOINCREMENT, IdForm INTEGER NOT NULL, Usuario INTEGER NOT NULL);
CREATE TABLE VistasCue (Id INTEGER PRIMARY KEY AUTOINCREMENT, IdCab INTEGER NOT NULL, Columna TEXT NOT NULL, Orden INTEGER NOT NULL DEFAULT 0, OrdenInicial INTEGER NOT NULL DEFAULT 0, Visible INTEGER NOT NULL DEFAULT 1);
INSERT INTO Formularios (Id, Clase, NomForm, formref, NroCue, Opcion) VALUES (501,'med03151','Condiciones de Venta',0,0,'butCondVenta'),(502,'ltpag','Tipos de Pago',0,0,'MenuLtpag');
INSERT INTO Accesos (Usuario, IdForm, cName, Permiso) VALUES (2,501,'',1),(2,502,'',0);
INSERT INTO FormControles (IdForm, TipoControl, campo, label, orden, posleft, postop, poswidth, posheight, posmaxlen, ismascara, posalig, isreq, isclave, page) VALUES
 (501,'LABEL','lblCondVenta','Condición de venta',0,10,10,0,0,0,'','I',0,0,2),
 (501,'TEXTB','Codigo','Código',1,120,40,80,0,6,'NUMn0','D',1,1,2),
 (501,'TEXTB','Descripcion','Descripción',2,120,40,300,0,50,'','I',1,0,2),
 (501,'TEXTB','Dias','Días',3,120,40,80,0,4,'NUMn0','D',0,0,2),
 (501,'CHECK','Contado','Contado',4,120,40,0,0,0,'','I',0,0,2),
 (501,'DATET','FechaAlta','Fecha Alta',5,120,40,0,0,0,'','I',0,0,2),
 (501,'TEXTB','Observaciones','Observaciones',6,120,20,400,60,200,'','I',0,0,3),
 (502,'TEXTB','Codigo','Código',1,120,20,60,0,3,'','I',1,1,2),
 (502,'TEXTB','Descripcion','Descripción',2,120,20,300,0,40,'','I',1,0,2),
 (502,'CHECK','Activo','Activo',3,120,20,0,0,0,'','I',0,0,2);
INSERT INTO FormGrillas (IdForm, Nivel, Consulta, Tabla) VALUES
 (501,0,'SELECT Codigo, Descripcion, Dias, Contado, FechaAlta, Observaciones FROM CondVenta ORDER BY Codigo','CondVenta'),
 (502,0,'SELECT Codigo, Descripcion, Activo FROM TiposPago ORDER BY Codigo','TiposPago');
CREATE TABLE CondVenta (Codigo INTEGER PRIMARY KEY, Descripcion TEXT NOT NULL DEFAULT '', Dias INTEGER DEFAULT 0, Contado INTEGER DEFAULT 0, FechaAlta DATETIME, Observaciones TEXT DEFAULT '');
INSERT INTO CondVenta (Codigo, Descripcion, Dias, Contado, FechaAlta, Observaciones) VALUES (1,'CONTADO',0,1,'2024-01-02',''),(2,'CUENTA CORRIENTE 30 DIAS',30,0,'2024-01-02','Factura a 30 días'),(3,'CUENTA CORRIENTE 60 DIAS',60,0,'2024-03-01','');
CREATE TABLE TiposPago (Codigo TEXT PRIMARY KEY, Descripcion TEXT NOT NULL DEFAULT '', Activo INTEGER DEFAULT 1);
INSERT INTO TiposPago (Codigo, Descripcion, Activo) VALUES ('EF','EFECTIVO',1),('TC','TARJETA DE CREDITO',1),('CH','CHEQUE',0);
CREATE TABLE CtasContables (CtaInterna TEXT PRIMARY KEY, Descripcion TEXT NOT NULL DEFAULT '');
INSERT INTO CtasContables (CtaInterna, Descripcion) VALUES ('2.1.01','PROVEEDORES'),('5.1.01','COMPRAS');
CREATE TABLE ClieProv (Codigo INTEGER PRIMARY KEY, Denominacion TEXT NOT NULL DEFAULT '');
INSERT INTO ClieProv (Codigo, Denominacion) VALUES (1,'CONSUMIDOR FINAL'),(2,'DISTRIBUIDORA NORTE');
CREATE TABLE PerFiscales (PerFiscal TEXT PRIMARY KEY);
INSERT INTO PerFiscales (PerFiscal) VALUES ('2024-01'),('2024-02');
CREATE TABLE Conceptos (Codigo INTEGER NOT NULL, Detalle TEXT NOT NULL DEFAULT '', Tipo TEXT NOT NULL DEFAULT '');
INSERT INTO Conceptos (Codigo, Detalle, Tipo) VALUES (1,'AJUSTE DE CAJA','ajtes'),(2,'ROTURA','ajinv');
CREATE TABLE Imagenes (Id INTEGER PRIMARY KEY, Nombre TEXT NOT NULL DEFAULT '');
INSERT INTO Imagenes (Id, Nombre) VALUES (1,'LOGO');
CREATE TABLE PtosVenta (PtoVta INTEGER PRIMARY KEY, Descripcion TEXT NOT NULL DEFAULT '');
INSERT INTO PtosVenta (PtoVta, Descripcion) VALUES (1,'CASA CENTRAL'),(2,'SUCURSAL');
CREATE TABLE TarifasCab (Id INTEGER PRIMARY KEY, DesdeFecha DATETIME, HastaFecha DATETIME);
INSERT INTO TarifasCab (Id, DesdeFecha, HastaFecha) VALUES (1,'2024-01-01','2024-06-30'),(2,'2024-07-01','2024-12-31');
CREATE TABLE vTbEstadoDiagST (Codigo INTEGER PRIMARY KEY, Detalle TEXT NOT NULL DEFAULT '');
INSERT INTO vTbEstadoDiagST (Codigo, Detalle) VALUES (1,'PENDIENTE'),(2,'DIAGNOSTICADO');
