-- Stand-in for SQL Server: what PostgreSQL needs to accept the plug-in's SQL Server SQL.
-- Load it before src/Schema/schema.sql.

-- SQL Server compares text without regard to case by default.
create collation if not exists ci (provider = icu, locale = 'und-u-ks-level2', deterministic = false);

create or replace function isnull(anycompatible, anycompatible) returns anycompatible
    language sql immutable as 'select coalesce($1, $2)';

-- isnull(bit_column, 0)
create or replace function isnull(boolean, integer) returns boolean
    language sql immutable as 'select coalesce($1, $2 <> 0)';
