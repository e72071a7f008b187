-- The main database (BBDD.mdb).
CREATE TABLE ConfPuesto (ok INTEGER, licencia TEXT);
INSERT INTO ConfPuesto VALUES (-1, 'SI');
CREATE TABLE tbl_configuracion (letraConf TEXT, CodIdioma TEXT, valor INTEGER);
INSERT INTO tbl_configuracion VALUES ('M', 'CAS', NULL), ('F', NULL, 10000100), ('R', NULL, 20000010);
CREATE TABLE reparaciones (NumReparacion INTEGER, NumEntradas INTEGER);
INSERT INTO reparaciones VALUES (1, 7), (2, 3);
CREATE TABLE tbl_incidencias (Programa TEXT, Usuario TEXT, Accion TEXT, Descripcion TEXT, Tipo INTEGER, Numero INTEGER, Fecha TEXT);
-- Form size in use (Redimensionar) and colour scheme of each form (Colorear).
CREATE TABLE tbl_dimensiones (ancho REAL, alto REAL);
INSERT INTO tbl_dimensiones VALUES (808, 587);
CREATE TABLE tbl_colores (formulario TEXT, indice INTEGER);
-- Translations of the form's texts (Idiomas, ConfRegional).
CREATE TABLE tbl_traducciones (CodIdioma TEXT, Texto TEXT, Traduccion TEXT);
INSERT INTO tbl_traducciones VALUES
 ('ENG', 'Copia de seguridad', 'Backup'),
 ('ENG', 'COPIA SEGURIDAD', 'BACKUP'),
 ('ENG', 'Seleccione la operación que desea realizar', 'Choose what you want to do'),
 ('ENG', 'Crear copia de seguridad', 'Create a backup'),
 ('ENG', 'Restaurar copia de seguridad', 'Restore a backup'),
 ('ENG', 'Aceptar', 'OK'),
 ('ENG', 'Cancelar', 'Cancel'),
 ('ENG', 'Salir', 'Exit'),
 ('ENG', 'Ayuda', 'Help');
