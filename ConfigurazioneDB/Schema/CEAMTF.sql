-- Schema of CEAMTF, the data database (connection string ConnStr / gConnStr), and of its historical
-- archives CEAMTF_yyMMddHHmmss: blocks of samples of each input (Blocchi) and their values (Misure).
-- Sample i of a block was taken at TempoInizio + TempoCampionamento * (i - 1) seconds.

CREATE TABLE dbo.Blocchi (
    NumBlocco int NOT NULL PRIMARY KEY,
    IDCanale nvarchar(20) NULL,
    Indirizzo nvarchar(50) NULL,
    NumCanale int NULL,
    TempoInizio datetime NULL,
    TempoCampionamento int NULL,
    NumMisure int NULL,
    UM nvarchar(20) NULL
)
GO

CREATE TABLE dbo.Misure (
    NumBlocco int NOT NULL,
    IndiceBlocco int NOT NULL,
    Valore float NULL
)
GO

CREATE PROCEDURE dbo.INSERT_BLOCCHI
    @IDCanale nvarchar(20),
    @Indirizzo nvarchar(50) = NULL,
    @NumCanale int = NULL,
    @TempoInizio nvarchar(20),
    @TempoCampionamento int,
    @UM nvarchar(20) = NULL,
    @NumBlocco int OUTPUT
AS
BEGIN
    SET NOCOUNT ON;
    SELECT @NumBlocco = ISNULL(MAX(NumBlocco), 0) + 1 FROM dbo.Blocchi;
    INSERT INTO dbo.Blocchi (NumBlocco, IDCanale, Indirizzo, NumCanale, TempoInizio, TempoCampionamento, NumMisure, UM) VALUES (@NumBlocco, @IDCanale, @Indirizzo, @NumCanale, @TempoInizio, @TempoCampionamento, 0, @UM);
END
GO

CREATE PROCEDURE dbo.INSERT_MISURE
    @NumBlocco int,
    @IndiceBlocco int,
    @Valore float
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.Misure (NumBlocco, IndiceBlocco, Valore) VALUES (@NumBlocco, @IndiceBlocco, @Valore);
    UPDATE dbo.Blocchi SET NumMisure = @IndiceBlocco WHERE NumBlocco = @NumBlocco AND NumMisure < @IndiceBlocco;
END
GO
