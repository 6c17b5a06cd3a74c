-- <drive>:\brirerel\INFHSYS.mdb: the hotel's SQL Server ("host,port") and its catalog.
CREATE TABLE con (ConServer varchar(100), catalogo varchar(100));
