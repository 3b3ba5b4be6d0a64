-- The database behind clsDbmOleDb (base2010.mdb): contact groups and their contacts, with the
-- names mdlDatabase gives them. padre_id defaults to 0, as an Access number field does.
CREATE TABLE contacto_grupo (
    id INTEGER PRIMARY KEY,
    padre_id INTEGER NOT NULL DEFAULT 0,
    Nombre TEXT,
    Activo BOOLEAN
);
CREATE TABLE contacto (
    id INTEGER PRIMARY KEY,
    grupo_id INTEGER,
    Nombre TEXT,
    email TEXT,
    activo BOOLEAN
);
