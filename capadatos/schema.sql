-- Esquema de la base de datos del sitio (SQLite). El inicio del sitio crea la base con este archivo
-- cuando falta.
CREATE TABLE doc_documento (id INTEGER PRIMARY KEY, active INTEGER DEFAULT 1, documento TEXT, documento_numero TEXT, prefijo TEXT,
  id_subtipoDocumento INTEGER, id_estadoTipoDocumento INTEGER, id_tercero INTEGER, id_usuario INTEGER, empresa TEXT);
CREATE TABLE ort_programacion (id INTEGER PRIMARY KEY, id_reporteTecnico INTEGER, [id_documento.ot] INTEGER);
CREATE VIEW v_ort_programacion AS SELECT p.*, d.documento_numero AS doc_documento_ot_documento_numero, d.prefijo AS doc_documento_ot_prefijo
  FROM ort_programacion p LEFT JOIN doc_documento d ON d.id = p.[id_documento.ot];
CREATE TABLE gen_firma (id INTEGER PRIMARY KEY, idobjeto INTEGER, tabla TEXT, id_contacto INTEGER, firma BLOB, fecha DATETIME, id_usuario INTEGER, empresa TEXT);
CREATE TABLE gen_archivo (id INTEGER PRIMARY KEY, idObjeto INTEGER, archivo TEXT, archivoBinario BLOB, descripcion TEXT, archivo_codigo TEXT, tabla TEXT,
  id_usuario INTEGER, empresa TEXT);
CREATE TABLE gen_envioCorreo (id INTEGER PRIMARY KEY, envioCorreo_codigo TEXT, tabla TEXT, id_subtipodocumento INTEGER, id_estadoTipoDocumento INTEGER);
CREATE TABLE gen_parametro (id INTEGER PRIMARY KEY, nombre TEXT, grupo TEXT, empresa TEXT, valor TEXT);
CREATE TABLE doc_evaluacion (id INTEGER PRIMARY KEY, evaluacion TEXT, id_subtipoDocumento INTEGER, activa INTEGER DEFAULT 1, orden INTEGER);
CREATE TABLE doc_pregunta (id INTEGER PRIMARY KEY, id_evaluacion INTEGER, pregunta TEXT, activa INTEGER DEFAULT 1, orden INTEGER);
CREATE TABLE doc_opcionRespuesta (id INTEGER PRIMARY KEY, id_pregunta INTEGER, opcionRespuesta TEXT, activa INTEGER DEFAULT 1, orden INTEGER);
CREATE TABLE doc_documento_evaluacion (id INTEGER PRIMARY KEY, id_documento INTEGER, id_evaluacion INTEGER, fechaEncuesta_ff DATETIME,
  personaEncuestada TEXT, observaciones TEXT, id_usuario INTEGER, empresa TEXT);
CREATE TABLE doc_documento_opcionRespuesta (id INTEGER PRIMARY KEY, id_documento INTEGER, id_pregunta INTEGER, id_opcionRespuesta INTEGER,
  id_usuario INTEGER, empresa TEXT);
-- Las transiciones de estado de documento que cada rol puede hacer.
CREATE TABLE doc_reglaEstado (id INTEGER PRIMARY KEY, id_rol INTEGER, id_estadoOrigen INTEGER, id_estadoDestino INTEGER);
CREATE TABLE seg_usuario (id INTEGER PRIMARY KEY, usuario TEXT, id_perfil INTEGER, id_usuario INTEGER, empresa TEXT);
CREATE TABLE seg_permiso (id INTEGER PRIMARY KEY, id_perfil INTEGER, pantalla TEXT, permiso TEXT);
CREATE TABLE ter_contacto (id INTEGER PRIMARY KEY, id_tercero INTEGER, nombre TEXT, codigoAcceso TEXT, id_usuario INTEGER, empresa TEXT);
