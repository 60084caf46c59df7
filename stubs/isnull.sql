-- Stand-in: PostgreSQL stands in for SQL Server. This gives it the two-argument isnull that the
-- screen's SQL calls.
create function isnull(numeric, numeric) returns numeric language sql immutable as 'select coalesce($1,$2)';
