-- Tables that Form1 reads and writes, in T-SQL for Microsoft SQL Server.
create table Tbl_MovimentosCab (
    IntId int identity(1,1) primary key,
    DtmData datetime,
    StrCodFornecedor nvarchar(50),
    StrNomeFornecedor nvarchar(255),
    StrDocumento nvarchar(100),
    StrNumDocumento nvarchar(50),
    StrUser nvarchar(100)
);
create table Tbl_MovimentosLin (
    IntId int identity(1,1) primary key,
    IntIdCab int,
    StrCodConformidade nvarchar(50),
    StrObs nvarchar(4000),
    BitS_N bit,
    StrDescritivo nvarchar(255),
    StrUser nvarchar(100)
);
create table Tbl_Conformidades (
    IntId int primary key,
    StrDescricao nvarchar(255)
);
create table Tbl_Utilizadores (
    StrNome nvarchar(100)
);
-- In a real installation the suppliers and documents are views on another system's data;
-- here they are plain tables under the same names.
create table view_fornecedores (
    no int,
    nome nvarchar(255)
);
create table view_documentos (
    nmdos nvarchar(100)
);
