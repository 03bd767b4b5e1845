-- The SQL Server stand-in's own objects in PostgreSQL: the SQL Server system functions that the
-- code and Entity Framework call, in schema sys (the stand-in's search path is dbo, sys), and the
-- comparison of a bit (boolean) with a number. Loading it again makes them afresh.
drop schema if exists sys cascade;
create schema sys;

-- SERVERPROPERTY: the edition Entity Framework asks for (3, not Azure) and the version the
-- stand-in announces at login.
create function sys.serverproperty(property text) returns text language sql stable as $$
    select case lower(property)
        when 'engineedition' then '3'
        when 'productversion' then '13.0.4001.0'
        when 'edition' then 'PostgreSQL ' || current_setting('server_version')
        when 'servername' then current_database()
    end
$$;

-- SCOPE_IDENTITY(): the identity value last given in this session.
create function sys.scope_identity() returns numeric language plpgsql volatile as $$
begin
    return lastval();
exception when object_not_in_prerequisite_state then
    return null;
end
$$;

-- @@ROWCOUNT: before a statement that reads it, the stand-in sets tds.rowcount to the count of the
-- statement before.
create function sys.rowcount() returns integer language sql stable as $$
    select coalesce(nullif(current_setting('tds.rowcount', true), ''), '0')::integer
$$;

-- sys.fn_listextendedproperty: a schema's, table's (or view's) or column's extended properties are
-- the keys and values of the JSON object in its comment.
create function sys.fn_listextendedproperty(property_name text, level0type text, level0name text,
    level1type text, level1name text, level2type text, level2name text)
returns table (objtype varchar, objname varchar, name varchar, value text) language sql stable as $$
    select upper(coalesce(level2type, level1type, level0type))::varchar, coalesce(level2name, level1name, level0name)::varchar,
           p.key::varchar, p.value
    from pg_namespace n
    left join pg_class c on c.relnamespace = n.oid and c.relname = lower(level1name)
    left join pg_attribute a on a.attrelid = c.oid and a.attname = lower(level2name)
    cross join lateral json_each_text(case
        when level2name is not null then col_description(c.oid, a.attnum)
        when level1name is not null then obj_description(c.oid, 'pg_class')
        else obj_description(n.oid, 'pg_namespace') end::json) p
    where n.nspname = lower(level0name) and (property_name is null or p.key = property_name)
$$;

-- bit = 1, bit <> 0 and the like.
create function sys.bit_eq(boolean, integer) returns boolean language sql immutable as 'select $1 = ($2 <> 0)';
create function sys.bit_eq(integer, boolean) returns boolean language sql immutable as 'select $2 = ($1 <> 0)';
create function sys.bit_ne(boolean, integer) returns boolean language sql immutable as 'select $1 <> ($2 <> 0)';
create function sys.bit_ne(integer, boolean) returns boolean language sql immutable as 'select $2 <> ($1 <> 0)';
create operator sys.= (leftarg = boolean, rightarg = integer, function = sys.bit_eq);
create operator sys.= (leftarg = integer, rightarg = boolean, function = sys.bit_eq);
create operator sys.<> (leftarg = boolean, rightarg = integer, function = sys.bit_ne);
create operator sys.<> (leftarg = integer, rightarg = boolean, function = sys.bit_ne);
