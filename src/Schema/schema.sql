-- The tables and functions of the database "DRARALIO_SqlServer" that the plug-in reads and
-- writes (PostgreSQL; stubs/sql/sqlserver_compat.sql is loaded first). Drops and creates them.

create schema if not exists rkv;

-- The value of "NAME:" in an attribute list "NAME:value;NAME2:value2;".
create or replace function rkv.GetAttValue(attributes text, name text) returns text
    language sql immutable as
$$ select case when position(name in attributes) > 0
               then split_part(substr(attributes, position(name in attributes) + length(name)), ';', 1) end $$;

drop table if exists t_fm_elementposition, t_items_point, qrr_raum, qrr_arbeitsplatz;

-- Stored label position per element (rkv_id) and label template (beschriftung).
create table t_fm_elementposition (
    id serial primary key,
    rkv_id varchar(50) not null,
    beschriftung varchar(100) collate ci not null,
    xwert float,
    ywert float,
    rotation float,
    skalierung float,
    hidden boolean,
    cruid integer,
    crdat timestamp,
    chuid integer,
    chdat timestamp
);

-- CAD block points; a room's insertion block has its RAUM_ID among the attributes.
create table t_items_point (
    id serial primary key,
    x float,
    y float,
    rotate float,
    layername varchar(100),
    attributes text,
    end_date timestamp
);

create table qrr_raum (
    rkv_id varchar(50) primary key,
    tuersnr varchar(20),
    nutzung varchar(100),
    flaeche numeric(10, 2)
);

create table qrr_arbeitsplatz (
    rkv_id varchar(50) primary key,
    ap_nr varchar(20),
    nutzer varchar(100)
);
