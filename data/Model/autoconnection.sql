-- The template of a new project or export database (<install folder>/Kernel/Data/model.mdb, copied there by
-- stubs/HostTypeLibs/AutoConnection.targets): an empty database; the auto-connection window creates the
-- tables it needs in the copy.
PRAGMA user_version = 1;
