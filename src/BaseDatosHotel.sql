-- The hotel's database: the old version's tables that the program reads (Emp, TAR, Resc, Cab) and
-- the new version's that it writes (NTar, NtarT, NtarC, NtarP). Dates are 'aaaammdd' text.
CREATE TABLE Emp (EmpCod nvarchar(5) PRIMARY KEY, EmpCom nvarchar(50), EmpAno nvarchar(4), EmpDia nvarchar(4), EmpRes int);
CREATE TABLE TAR (TarNom nvarchar(50), TarIni nvarchar(8), TarFin nvarchar(8), TarTipo smallint, TarUso nvarchar(1),
    TarTipoP nvarchar(1), TarHH float, TarHD float, TarMP float, TarPC float, TarDes float, TarCom float, TarCena float,
    TarClave nvarchar(1), Tar3p float, Tar3pt nvarchar(1), Tar4p float, Tar4pt nvarchar(1), Tar1n float, Tar1nt nvarchar(1),
    Tar2n float, Tar2nt nvarchar(1), Manual nvarchar(10));
CREATE TABLE Resc (RescNum int PRIMARY KEY, RescEst nvarchar(1), RescIni nvarchar(8), RescFin nvarchar(8));
CREATE TABLE Cab (CabEst int PRIMARY KEY, CabIni nvarchar(8), CabFin nvarchar(8));
CREATE TABLE NTar (IdTarifa int PRIMARY KEY, Nombre nvarchar(50), Iva bit, Manual nvarchar(10));
CREATE TABLE NtarT (IdTarifa int, IdTemp smallint, Nombre nvarchar(50), ColorFondo int, ColorLetra int, PRIMARY KEY (IdTarifa, IdTemp));
CREATE TABLE NtarC (IdTarifa int, Fecha nvarchar(8), IdTemp smallint, PRIMARY KEY (IdTarifa, Fecha));
CREATE TABLE NtarP (IdTarifa int, IdTemp smallint, IdTipoHab smallint, TarUso nvarchar(1), TarTipoP nvarchar(1),
    TarHH float, TarHD float, TarMP float, TarPC float, TarDes float, TarCom float, TarCen float,
    TarClave3p nvarchar(1), Tar3p float, Tar3pt nvarchar(1), TarClave4p nvarchar(1), Tar4p float, Tar4pt nvarchar(1),
    TarClave1n nvarchar(1), Tar1n float, Tar1nt nvarchar(1), TarClave2n nvarchar(1), Tar2n float, Tar2nt nvarchar(1));
