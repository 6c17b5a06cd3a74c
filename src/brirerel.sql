-- C:\brirerel.mdb: the drive letter of the hotel's files.
CREATE TABLE brirerel (Cod varchar(10), unidad varchar(1));
