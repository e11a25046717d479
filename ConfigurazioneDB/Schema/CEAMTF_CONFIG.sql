-- Schema of CEAMTF_CONFIG, the configuration database (connection string ConnStrConf / gConnStrConf).
-- Run by cInstallDB batch by batch (batches end at lines holding only GO). Dates reach the
-- procedures as text 'yyyy-dd-MM HH:mm:ss' (year-day-month) and are stored in datetime columns.

CREATE TABLE dbo.Proprieta (
    PR_Nome nvarchar(50) NOT NULL PRIMARY KEY,
    PR_Valore nvarchar(1000) NULL
)
GO

CREATE TABLE dbo.Log (
    LG_ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    LG_Tempo datetime NULL,
    LG_Msg nvarchar(1000) NULL
)
GO

CREATE TABLE dbo.Utenti (
    US_ID int NOT NULL PRIMARY KEY,
    US_Nome nvarchar(100) NULL,
    US_Livello int NULL,
    US_Password nvarchar(100) NULL,
    US_ModificaPrima bit NULL,
    US_IntervalloScadenza int NULL,
    US_TempoScadenza datetime NULL,
    US_Abilitato bit NULL,
    US_Modificato bit NULL,
    US_Attivo bit NULL
)
GO

-- User 0 is the system: alarms not yet acknowledged point to it (joins with AA_Utente).
INSERT INTO dbo.Utenti (US_ID, US_Nome, US_Livello, US_Password, US_ModificaPrima, US_IntervalloScadenza, US_Abilitato, US_Modificato, US_Attivo) VALUES (0, '', 0, '', 0, 0, 0, 0, 0)
GO

CREATE TABLE dbo.Gruppi (
    GR_ID int NOT NULL PRIMARY KEY,
    GR_Nome nvarchar(100) NULL,
    GR_Attivo bit NULL
)
GO

CREATE TABLE dbo.UtentiGruppi (
    UG_Utente int NOT NULL,
    UG_Gruppo int NOT NULL
)
GO

CREATE TABLE dbo.ListaNumeriSms (
    LS_ID int NOT NULL PRIMARY KEY,
    LS_Numero nvarchar(50) NULL,
    LS_Nome nvarchar(100) NULL,
    LS_Attivo bit NULL,
    LS_RepDo int NULL,
    LS_RepLu int NULL,
    LS_RepMa int NULL,
    LS_RepMe int NULL,
    LS_RepGi int NULL,
    LS_RepVe int NULL,
    LS_RepSa int NULL
)
GO

CREATE TABLE dbo.SmsGruppi (
    SG_Numero int NOT NULL,
    SG_Gruppo int NOT NULL
)
GO

CREATE TABLE dbo.ListaMail (
    LM_ID int NOT NULL PRIMARY KEY,
    LM_Indirizzo nvarchar(100) NULL,
    LM_Nome nvarchar(100) NULL,
    LM_Attivo bit NULL,
    LM_RepDo int NULL,
    LM_RepLu int NULL,
    LM_RepMa int NULL,
    LM_RepMe int NULL,
    LM_RepGi int NULL,
    LM_RepVe int NULL,
    LM_RepSa int NULL
)
GO

CREATE TABLE dbo.MailGruppi (
    MG_Mail int NOT NULL,
    MG_Gruppo int NOT NULL
)
GO

CREATE TABLE dbo.WebServerLinks (
    WL_ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    WL_Nome nvarchar(100) NULL,
    WL_Descrizione nvarchar(200) NULL,
    WL_Immagine nvarchar(500) NULL,
    WL_Link nvarchar(200) NULL
)
GO

CREATE TABLE dbo.ConfInterfaccia (
    CI_Utente int NOT NULL,
    CI_ID nvarchar(50) NOT NULL,
    CI_Width int NULL,
    CI_Height int NULL,
    CI_Top int NULL,
    CI_Left int NULL,
    CI_WindowState int NULL,
    CI_Focused bit NULL
)
GO

CREATE TABLE dbo.ConfCanali (
    CC_ID nvarchar(20) NOT NULL PRIMARY KEY,
    CC_Descrizione nvarchar(100) NULL,
    CC_Abilitato bit NULL,
    CC_TipoIngresso int NULL,
    CC_Dispositivo nvarchar(50) NULL,
    CC_FullAddress nvarchar(100) NULL,
    CC_AbilitaManutenzione bit NULL,
    CC_AbilitaCalibrazione bit NULL,
    CC_PrimaNotifica int NULL,
    CC_OgniNotifica int NULL,
    CC_MailManutenzione bit NULL,
    CC_SmsManutenzione bit NULL,
    CC_InManutenzione bit NULL,
    CC_InCalibrazione bit NULL,
    CC_MTBM int NULL,
    CC_UM nvarchar(20) NULL,
    CC_Decimali int NULL,
    CC_TempoCampionamento int NULL,
    CC_DataLogger bit NULL,
    CC_Formula nvarchar(500) NULL,
    CC_Sorgente nvarchar(20) NULL,
    CC_Procedura nvarchar(255) NULL,
    CC_Immagine nvarchar(255) NULL,
    CC_Varie nvarchar(255) NULL,
    CC_Etichette varbinary(max) NULL,
    CC_Allarme1 int NULL,
    CC_Sp1 float NULL,
    CC_Ritardo1 int NULL,
    CC_Criticita1 int NULL,
    CC_Attivita11 int NULL,
    CC_Uscita11 nvarchar(20) NULL,
    CC_Attivita12 int NULL,
    CC_Uscita12 nvarchar(20) NULL,
    CC_Allarme2 int NULL,
    CC_Sp2 float NULL,
    CC_Ritardo2 int NULL,
    CC_Criticita2 int NULL,
    CC_Attivita21 int NULL,
    CC_Uscita21 nvarchar(20) NULL,
    CC_Attivita22 int NULL,
    CC_Uscita22 nvarchar(20) NULL,
    CC_Allarme3 int NULL,
    CC_Sp3 float NULL,
    CC_Ritardo3 int NULL,
    CC_Criticita3 int NULL,
    CC_Attivita31 int NULL,
    CC_Uscita31 nvarchar(20) NULL,
    CC_Attivita32 int NULL,
    CC_Uscita32 nvarchar(20) NULL,
    CC_Allarme4 int NULL,
    CC_Sp4 float NULL,
    CC_Ritardo4 int NULL,
    CC_Criticita4 int NULL,
    CC_Attivita41 int NULL,
    CC_Uscita41 nvarchar(20) NULL,
    CC_Attivita42 int NULL,
    CC_Uscita42 nvarchar(20) NULL,
    CC_Ritardo5 int NULL,
    CC_Criticita5 int NULL,
    CC_Attivita51 int NULL,
    CC_Uscita51 nvarchar(20) NULL,
    CC_Attivita52 int NULL,
    CC_Uscita52 nvarchar(20) NULL,
    CC_WebCamStato1 int NULL,
    CC_WebCamDevice1 nvarchar(100) NULL,
    CC_WebCamRate1 int NULL,
    CC_WebCamImageUri1 nvarchar(255) NULL,
    CC_WebCamCredenziali1 bit NULL,
    CC_WebCamUserName1 nvarchar(50) NULL,
    CC_WebCamPassword1 nvarchar(50) NULL,
    CC_WebCamDomain1 nvarchar(50) NULL,
    CC_WebCamStato2 int NULL,
    CC_WebCamDevice2 nvarchar(100) NULL,
    CC_WebCamRate2 int NULL,
    CC_WebCamImageUri2 nvarchar(255) NULL,
    CC_WebCamCredenziali2 bit NULL,
    CC_WebCamUserName2 nvarchar(50) NULL,
    CC_WebCamPassword2 nvarchar(50) NULL,
    CC_WebCamDomain2 nvarchar(50) NULL
)
GO

CREATE TABLE dbo.IngressiGruppi (
    IG_Ingresso nvarchar(20) NOT NULL,
    IG_Gruppo int NOT NULL
)
GO

CREATE TABLE dbo.ConfUscite (
    CU_ID nvarchar(20) NOT NULL PRIMARY KEY,
    CU_Descrizione nvarchar(100) NULL,
    CU_Abilitato bit NULL,
    CU_TipoIngresso int NULL,
    CU_Dispositivo nvarchar(50) NULL,
    CU_FullAddress nvarchar(100) NULL,
    CU_AbilitaManutenzione bit NULL,
    CU_AbilitaCalibrazione bit NULL,
    CU_PrimaNotifica int NULL,
    CU_OgniNotifica int NULL,
    CU_MailManutenzione bit NULL,
    CU_SmsManutenzione bit NULL,
    CU_InManutenzione bit NULL,
    CU_InCalibrazione bit NULL,
    CU_MTBM int NULL,
    CU_MailFall bit NULL,
    CU_SmsFall bit NULL,
    CU_TempoTentativi int NULL
)
GO

CREATE TABLE dbo.UsciteGruppi (
    UG_Uscita nvarchar(20) NOT NULL,
    UG_Gruppo int NOT NULL
)
GO

CREATE TABLE dbo.Criticita (
    CR_ID int NOT NULL PRIMARY KEY,
    CR_Nome nvarchar(50) NULL,
    CR_RichiediNotaAcc bit NULL,
    CR_Invio int NULL,
    CR_Accetta int NULL,
    CR_TipoRipeti int NULL,
    CR_MinRipeti int NULL
)
GO

CREATE TABLE dbo.Dispositivi (
    DI_Nome nvarchar(50) NOT NULL PRIMARY KEY,
    DI_Modello nvarchar(50) NULL,
    DI_Porta nvarchar(50) NULL,
    DI_Indirizzo nvarchar(50) NULL
)
GO

CREATE TABLE dbo.PagineTrend (
    PT_ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    PT_Descrizione nvarchar(50) NULL,
    PT_IDIngresso1 nvarchar(20) NULL,
    PT_Colore1 int NULL,
    PT_IDIngresso2 nvarchar(20) NULL,
    PT_Colore2 int NULL,
    PT_IDIngresso3 nvarchar(20) NULL,
    PT_Colore3 int NULL,
    PT_AllarmeIng1 nvarchar(20) NULL,
    PT_AllarmeIndex1 int NULL,
    PT_AllarmeColore1 int NULL,
    PT_VisRealTime1 bit NULL,
    PT_AllarmeIng2 nvarchar(20) NULL,
    PT_AllarmeIndex2 int NULL,
    PT_AllarmeColore2 int NULL,
    PT_VisRealTime2 bit NULL,
    PT_AllarmeIng3 nvarchar(20) NULL,
    PT_AllarmeIndex3 int NULL,
    PT_AllarmeColore3 int NULL,
    PT_VisRealTime3 bit NULL,
    PT_AllarmeIng4 nvarchar(20) NULL,
    PT_AllarmeIndex4 int NULL,
    PT_AllarmeColore4 int NULL,
    PT_VisRealTime4 bit NULL,
    PT_LimiteAlto float NULL,
    PT_LimiteBasso float NULL,
    PT_Zoom int NULL,
    PT_Aggiornamento int NULL
)
GO

CREATE TABLE dbo.ValoriAttuali (
    VA_ID nvarchar(20) NOT NULL PRIMARY KEY,
    VA_Valore float NULL,
    VA_ComResult int NULL,
    VA_Tempo datetime NULL,
    VA_Allarme int NULL
)
GO

CREATE TABLE dbo.AllarmiAttivi (
    AA_IDAllarme int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    AA_DataOra datetime NULL,
    AA_IDIngresso nvarchar(20) NULL,
    AA_TipoAll nvarchar(5) NULL,
    AA_DataOraAcc datetime NULL,
    AA_DataOraFine datetime NULL,
    AA_Codice int NULL,
    AA_Descr nvarchar(100) NULL,
    AA_Utente int NULL,
    AA_Note nvarchar(200) NULL
)
GO

CREATE TABLE dbo.StoricoAllarmi (
    SA_ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    SA_IDAllarme int NULL,
    SA_DataOra datetime NULL,
    SA_IDIngresso nvarchar(20) NULL,
    SA_TipoAll nvarchar(5) NULL,
    SA_DataOraAcc datetime NULL,
    SA_DataOraFine datetime NULL,
    SA_Codice int NULL,
    SA_Descr nvarchar(100) NULL,
    SA_Utente int NULL,
    SA_Note nvarchar(200) NULL
)
GO

CREATE TABLE dbo.TempAllarmi (
    TA_ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    TA_IDIng nvarchar(20) NULL,
    TA_All int NULL,
    TA_Inizio datetime NULL
)
GO

CREATE TABLE dbo.RipetizioneAllarmi (
    RA_ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    RA_Ingresso nvarchar(20) NULL,
    RA_Allarme int NULL,
    RA_UltimoInvio datetime NULL,
    RA_Tempo datetime NULL,
    RA_Valore float NULL
)
GO

CREATE TABLE dbo.Azioni (
    AZ_ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    AZ_Tempo datetime NULL,
    AZ_TempoAzione datetime NULL,
    AZ_Ing nvarchar(20) NULL,
    AZ_All int NULL,
    AZ_Azione int NULL,
    AZ_Uscita nvarchar(20) NULL,
    AZ_Valore float NULL,
    AZ_Descr nvarchar(100) NULL,
    AZ_Tipo nvarchar(50) NULL
)
GO

CREATE TABLE dbo.Comandi (
    CM_ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    CM_Tempo datetime NULL,
    CM_Comando int NULL,
    CM_Args varbinary(max) NULL,
    CM_Risultato int NULL
)
GO

CREATE TABLE dbo.InterventiManutenzione (
    IM_Num int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    IM_TempoInizio datetime NULL,
    IM_TempoFine datetime NULL,
    IM_TipoSonda int NULL,
    IM_ID nvarchar(20) NULL,
    IM_TipoIntervento int NULL,
    IM_CalibrazioneAlterata bit NULL,
    IM_ValiditaCalibrazione int NULL,
    IM_Utente int NULL,
    IM_Note nvarchar(500) NULL
)
GO

CREATE TABLE dbo.StatoManutenzione (
    SN_Num int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    SN_Tempo datetime NULL,
    SN_TipoSonda int NULL,
    SN_ID nvarchar(20) NULL,
    SN_Campo int NULL,
    SN_Valore bit NULL,
    SN_Utente int NULL
)
GO

CREATE TABLE dbo.ScadenzeManutenzione (
    SM_Tempo datetime NULL,
    SM_TipoSonda int NULL,
    SM_ID nvarchar(20) NULL,
    SM_TipoScadenza int NULL
)
GO

CREATE TABLE dbo.NotificaManutenzione (
    NM_TipoSonda int NULL,
    NM_ID nvarchar(20) NULL,
    NM_TipoScadenza int NULL,
    NM_UltimaNotifica datetime NULL
)
GO

CREATE PROCEDURE dbo.INSERT_UTENTI
    @ID int,
    @Nome nvarchar(100),
    @Livello int,
    @Password nvarchar(100),
    @ModificaPrima bit,
    @IntervalloScadenza int,
    @TempoScadenza nvarchar(20),
    @Abilitato bit,
    @Modificato bit,
    @Attivo bit
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.Utenti (US_ID, US_Nome, US_Livello, US_Password, US_ModificaPrima, US_IntervalloScadenza, US_TempoScadenza, US_Abilitato, US_Modificato, US_Attivo) VALUES (@ID, @Nome, @Livello, @Password, @ModificaPrima, @IntervalloScadenza, @TempoScadenza, @Abilitato, @Modificato, @Attivo);
END
GO

CREATE PROCEDURE dbo.INSERT_UTENTIGRUPPI
    @Utente int,
    @Gruppo int
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.UtentiGruppi (UG_Utente, UG_Gruppo) VALUES (@Utente, @Gruppo);
END
GO

CREATE PROCEDURE dbo.UPDATE_UTENTE
    @Nome nvarchar(100),
    @Password nvarchar(100),
    @Tempo nvarchar(20)
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE dbo.Utenti SET US_Password = @Password, US_Modificato = 1 WHERE US_Nome = @Nome;
    UPDATE dbo.Utenti SET US_TempoScadenza = @Tempo WHERE US_Nome = @Nome AND @Tempo <> '';
    UPDATE dbo.Utenti SET US_TempoScadenza = NULL WHERE US_Nome = @Nome AND @Tempo = '';
END
GO

CREATE PROCEDURE dbo.INSERT_GRUPPI
    @ID int,
    @Nome nvarchar(100),
    @Attivo bit
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.Gruppi (GR_ID, GR_Nome, GR_Attivo) VALUES (@ID, @Nome, @Attivo);
END
GO

CREATE PROCEDURE dbo.insert_ListaNumeriSms
    @ID int,
    @Numero nvarchar(50),
    @Nome nvarchar(100),
    @Attivo bit,
    @RepDo int,
    @RepLu int,
    @RepMa int,
    @RepMe int,
    @RepGi int,
    @RepVe int,
    @RepSa int
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.ListaNumeriSms (LS_ID, LS_Numero, LS_Nome, LS_Attivo, LS_RepDo, LS_RepLu, LS_RepMa, LS_RepMe, LS_RepGi, LS_RepVe, LS_RepSa) VALUES (@ID, @Numero, @Nome, @Attivo, @RepDo, @RepLu, @RepMa, @RepMe, @RepGi, @RepVe, @RepSa);
END
GO

CREATE PROCEDURE dbo.INSERT_SMSGRUPPI
    @Numero int,
    @Gruppo int
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.SmsGruppi (SG_Numero, SG_Gruppo) VALUES (@Numero, @Gruppo);
END
GO

CREATE PROCEDURE dbo.insert_ListaMail
    @ID int,
    @Ind nvarchar(100),
    @Nome nvarchar(100),
    @Attivo bit,
    @RepDo int,
    @RepLu int,
    @RepMa int,
    @RepMe int,
    @RepGi int,
    @RepVe int,
    @RepSa int
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.ListaMail (LM_ID, LM_Indirizzo, LM_Nome, LM_Attivo, LM_RepDo, LM_RepLu, LM_RepMa, LM_RepMe, LM_RepGi, LM_RepVe, LM_RepSa) VALUES (@ID, @Ind, @Nome, @Attivo, @RepDo, @RepLu, @RepMa, @RepMe, @RepGi, @RepVe, @RepSa);
END
GO

CREATE PROCEDURE dbo.INSERT_MAILGRUPPI
    @Mail int,
    @Gruppo int
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.MailGruppi (MG_Mail, MG_Gruppo) VALUES (@Mail, @Gruppo);
END
GO

CREATE PROCEDURE dbo.INSERT_WEBSERVERLINKS
    @Nome nvarchar(100),
    @Descrizione nvarchar(200),
    @Immagine nvarchar(500),
    @Link nvarchar(200)
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.WebServerLinks (WL_Nome, WL_Descrizione, WL_Immagine, WL_Link) VALUES (@Nome, @Descrizione, @Immagine, @Link);
END
GO

CREATE PROCEDURE dbo.INSERT_CONFINTERFACCIA
    @Utente int,
    @ID nvarchar(50),
    @Width int,
    @Height int,
    @Top int,
    @Left int,
    @WindowState int,
    @Focused bit
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.ConfInterfaccia (CI_Utente, CI_ID, CI_Width, CI_Height, CI_Top, CI_Left, CI_WindowState, CI_Focused) VALUES (@Utente, @ID, @Width, @Height, @Top, @Left, @WindowState, @Focused);
END
GO

CREATE PROCEDURE dbo.INSERT_CONFCANALI
    @ID nvarchar(20),
    @Descrizione nvarchar(100),
    @Abilitato bit,
    @TipoIngresso int,
    @Dispositivo nvarchar(50),
    @FullAddress nvarchar(100),
    @AbilitaManutenzione bit,
    @AbilitaCalibrazione bit,
    @PrimaNotifica int,
    @OgniNotifica int,
    @MailManutenzione bit,
    @SmsManutenzione bit,
    @InManutenzione bit,
    @InCalibrazione bit,
    @MTBM int,
    @UM nvarchar(20),
    @Decimali int,
    @TempoCampionamento int,
    @DataLogger bit,
    @Formula nvarchar(500),
    @Sorgente nvarchar(20),
    @Procedura nvarchar(255),
    @Immagine nvarchar(255),
    @Varie nvarchar(255),
    @Etichette varbinary(max),
    @Allarme1 int,
    @Sp1 float,
    @Ritardo1 int,
    @Criticita1 int,
    @Attivita11 int,
    @Uscita11 nvarchar(20),
    @Attivita12 int,
    @Uscita12 nvarchar(20),
    @Allarme2 int,
    @Sp2 float,
    @Ritardo2 int,
    @Criticita2 int,
    @Attivita21 int,
    @Uscita21 nvarchar(20),
    @Attivita22 int,
    @Uscita22 nvarchar(20),
    @Allarme3 int,
    @Sp3 float,
    @Ritardo3 int,
    @Criticita3 int,
    @Attivita31 int,
    @Uscita31 nvarchar(20),
    @Attivita32 int,
    @Uscita32 nvarchar(20),
    @Allarme4 int,
    @Sp4 float,
    @Ritardo4 int,
    @Criticita4 int,
    @Attivita41 int,
    @Uscita41 nvarchar(20),
    @Attivita42 int,
    @Uscita42 nvarchar(20),
    @Ritardo5 int,
    @Criticita5 int,
    @Attivita51 int,
    @Uscita51 nvarchar(20),
    @Attivita52 int,
    @Uscita52 nvarchar(20),
    @WebCamStato1 int,
    @WebCamDevice1 nvarchar(100),
    @WebCamRate1 int,
    @WebCamImageUri1 nvarchar(255),
    @WebCamCredenziali1 bit,
    @WebCamUserName1 nvarchar(50),
    @WebCamPassword1 nvarchar(50),
    @WebCamDomain1 nvarchar(50),
    @WebCamStato2 int,
    @WebCamDevice2 nvarchar(100),
    @WebCamRate2 int,
    @WebCamImageUri2 nvarchar(255),
    @WebCamCredenziali2 bit,
    @WebCamUserName2 nvarchar(50),
    @WebCamPassword2 nvarchar(50),
    @WebCamDomain2 nvarchar(50)
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.ConfCanali (CC_ID, CC_Descrizione, CC_Abilitato, CC_TipoIngresso, CC_Dispositivo, CC_FullAddress, CC_AbilitaManutenzione, CC_AbilitaCalibrazione, CC_PrimaNotifica, CC_OgniNotifica, CC_MailManutenzione, CC_SmsManutenzione, CC_InManutenzione, CC_InCalibrazione, CC_MTBM, CC_UM, CC_Decimali, CC_TempoCampionamento, CC_DataLogger, CC_Formula, CC_Sorgente, CC_Procedura, CC_Immagine, CC_Varie, CC_Etichette, CC_Allarme1, CC_Sp1, CC_Ritardo1, CC_Criticita1, CC_Attivita11, CC_Uscita11, CC_Attivita12, CC_Uscita12, CC_Allarme2, CC_Sp2, CC_Ritardo2, CC_Criticita2, CC_Attivita21, CC_Uscita21, CC_Attivita22, CC_Uscita22, CC_Allarme3, CC_Sp3, CC_Ritardo3, CC_Criticita3, CC_Attivita31, CC_Uscita31, CC_Attivita32, CC_Uscita32, CC_Allarme4, CC_Sp4, CC_Ritardo4, CC_Criticita4, CC_Attivita41, CC_Uscita41, CC_Attivita42, CC_Uscita42, CC_Ritardo5, CC_Criticita5, CC_Attivita51, CC_Uscita51, CC_Attivita52, CC_Uscita52, CC_WebCamStato1, CC_WebCamDevice1, CC_WebCamRate1, CC_WebCamImageUri1, CC_WebCamCredenziali1, CC_WebCamUserName1, CC_WebCamPassword1, CC_WebCamDomain1, CC_WebCamStato2, CC_WebCamDevice2, CC_WebCamRate2, CC_WebCamImageUri2, CC_WebCamCredenziali2, CC_WebCamUserName2, CC_WebCamPassword2, CC_WebCamDomain2) VALUES (@ID, @Descrizione, @Abilitato, @TipoIngresso, @Dispositivo, @FullAddress, @AbilitaManutenzione, @AbilitaCalibrazione, @PrimaNotifica, @OgniNotifica, @MailManutenzione, @SmsManutenzione, @InManutenzione, @InCalibrazione, @MTBM, @UM, @Decimali, @TempoCampionamento, @DataLogger, @Formula, @Sorgente, @Procedura, @Immagine, @Varie, @Etichette, @Allarme1, @Sp1, @Ritardo1, @Criticita1, @Attivita11, @Uscita11, @Attivita12, @Uscita12, @Allarme2, @Sp2, @Ritardo2, @Criticita2, @Attivita21, @Uscita21, @Attivita22, @Uscita22, @Allarme3, @Sp3, @Ritardo3, @Criticita3, @Attivita31, @Uscita31, @Attivita32, @Uscita32, @Allarme4, @Sp4, @Ritardo4, @Criticita4, @Attivita41, @Uscita41, @Attivita42, @Uscita42, @Ritardo5, @Criticita5, @Attivita51, @Uscita51, @Attivita52, @Uscita52, @WebCamStato1, @WebCamDevice1, @WebCamRate1, @WebCamImageUri1, @WebCamCredenziali1, @WebCamUserName1, @WebCamPassword1, @WebCamDomain1, @WebCamStato2, @WebCamDevice2, @WebCamRate2, @WebCamImageUri2, @WebCamCredenziali2, @WebCamUserName2, @WebCamPassword2, @WebCamDomain2);
END
GO

CREATE PROCEDURE dbo.INSERT_CONFUSCITE
    @ID nvarchar(20),
    @Descrizione nvarchar(100),
    @Abilitato bit,
    @TipoIngresso int,
    @Dispositivo nvarchar(50),
    @FullAddress nvarchar(100),
    @AbilitaManutenzione bit,
    @AbilitaCalibrazione bit,
    @PrimaNotifica int,
    @OgniNotifica int,
    @MailManutenzione bit,
    @SmsManutenzione bit,
    @InManutenzione bit,
    @InCalibrazione bit,
    @MTBM int,
    @MailFall bit,
    @SmsFall bit,
    @TempoTentativi int
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.ConfUscite (CU_ID, CU_Descrizione, CU_Abilitato, CU_TipoIngresso, CU_Dispositivo, CU_FullAddress, CU_AbilitaManutenzione, CU_AbilitaCalibrazione, CU_PrimaNotifica, CU_OgniNotifica, CU_MailManutenzione, CU_SmsManutenzione, CU_InManutenzione, CU_InCalibrazione, CU_MTBM, CU_MailFall, CU_SmsFall, CU_TempoTentativi) VALUES (@ID, @Descrizione, @Abilitato, @TipoIngresso, @Dispositivo, @FullAddress, @AbilitaManutenzione, @AbilitaCalibrazione, @PrimaNotifica, @OgniNotifica, @MailManutenzione, @SmsManutenzione, @InManutenzione, @InCalibrazione, @MTBM, @MailFall, @SmsFall, @TempoTentativi);
END
GO

CREATE PROCEDURE dbo.INSERT_CRITICITA
    @ID int,
    @Nome nvarchar(50),
    @RichiediNotaAcc bit,
    @Invio int,
    @Accetta int,
    @TipoRipeti int,
    @MinRipeti int
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.Criticita (CR_ID, CR_Nome, CR_RichiediNotaAcc, CR_Invio, CR_Accetta, CR_TipoRipeti, CR_MinRipeti) VALUES (@ID, @Nome, @RichiediNotaAcc, @Invio, @Accetta, @TipoRipeti, @MinRipeti);
END
GO

CREATE PROCEDURE dbo.INSERT_DISPOSITIVI
    @Nome nvarchar(50),
    @Modello nvarchar(50),
    @Porta nvarchar(50),
    @Indirizzo nvarchar(50)
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.Dispositivi (DI_Nome, DI_Modello, DI_Porta, DI_Indirizzo) VALUES (@Nome, @Modello, @Porta, @Indirizzo);
END
GO

CREATE PROCEDURE dbo.INSERT_PAGINETREND
    @Descrizione nvarchar(50),
    @IDIngresso1 nvarchar(20),
    @Colore1 int,
    @IDIngresso2 nvarchar(20),
    @Colore2 int,
    @IDIngresso3 nvarchar(20),
    @Colore3 int,
    @AllarmeIng1 nvarchar(20),
    @AllarmeIndex1 int,
    @AllarmeColore1 int,
    @VisRealTime1 bit,
    @AllarmeIng2 nvarchar(20),
    @AllarmeIndex2 int,
    @AllarmeColore2 int,
    @VisRealTime2 bit,
    @AllarmeIng3 nvarchar(20),
    @AllarmeIndex3 int,
    @AllarmeColore3 int,
    @VisRealTime3 bit,
    @AllarmeIng4 nvarchar(20),
    @AllarmeIndex4 int,
    @AllarmeColore4 int,
    @VisRealTime4 bit,
    @LimiteAlto float,
    @LimiteBasso float,
    @Zoom int,
    @Aggiornamento int
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.PagineTrend (PT_Descrizione, PT_IDIngresso1, PT_Colore1, PT_IDIngresso2, PT_Colore2, PT_IDIngresso3, PT_Colore3, PT_AllarmeIng1, PT_AllarmeIndex1, PT_AllarmeColore1, PT_VisRealTime1, PT_AllarmeIng2, PT_AllarmeIndex2, PT_AllarmeColore2, PT_VisRealTime2, PT_AllarmeIng3, PT_AllarmeIndex3, PT_AllarmeColore3, PT_VisRealTime3, PT_AllarmeIng4, PT_AllarmeIndex4, PT_AllarmeColore4, PT_VisRealTime4, PT_LimiteAlto, PT_LimiteBasso, PT_Zoom, PT_Aggiornamento) VALUES (@Descrizione, @IDIngresso1, @Colore1, @IDIngresso2, @Colore2, @IDIngresso3, @Colore3, @AllarmeIng1, @AllarmeIndex1, @AllarmeColore1, @VisRealTime1, @AllarmeIng2, @AllarmeIndex2, @AllarmeColore2, @VisRealTime2, @AllarmeIng3, @AllarmeIndex3, @AllarmeColore3, @VisRealTime3, @AllarmeIng4, @AllarmeIndex4, @AllarmeColore4, @VisRealTime4, @LimiteAlto, @LimiteBasso, @Zoom, @Aggiornamento);
END
GO

CREATE PROCEDURE dbo.UPDATE_MAN_CONFCANALI
    @ID nvarchar(20),
    @InManutenzione bit
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE dbo.ConfCanali SET CC_InManutenzione = @InManutenzione WHERE CC_ID = @ID;
END
GO

CREATE PROCEDURE dbo.UPDATE_CAL_CONFCANALI
    @ID nvarchar(20),
    @InCalibrazione bit
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE dbo.ConfCanali SET CC_InCalibrazione = @InCalibrazione WHERE CC_ID = @ID;
END
GO

CREATE PROCEDURE dbo.UPDATE_MAN_CONFUSCITE
    @ID nvarchar(20),
    @InManutenzione bit
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE dbo.ConfUscite SET CU_InManutenzione = @InManutenzione WHERE CU_ID = @ID;
END
GO

CREATE PROCEDURE dbo.UPDATE_CAL_CONFUSCITE
    @ID nvarchar(20),
    @InCalibrazione bit
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE dbo.ConfUscite SET CU_InCalibrazione = @InCalibrazione WHERE CU_ID = @ID;
END
GO

CREATE PROCEDURE dbo.UPDATE_VALORIATTUALI
    @ID nvarchar(20),
    @Valore float,
    @ComResult int,
    @Tempo nvarchar(20)
AS
BEGIN
    SET NOCOUNT ON;
    IF EXISTS (SELECT VA_ID FROM dbo.ValoriAttuali WHERE VA_ID = @ID)
        UPDATE dbo.ValoriAttuali SET VA_Valore = @Valore, VA_ComResult = @ComResult, VA_Tempo = @Tempo WHERE VA_ID = @ID;
    ELSE
        INSERT INTO dbo.ValoriAttuali (VA_ID, VA_Valore, VA_ComResult, VA_Tempo, VA_Allarme) VALUES (@ID, @Valore, @ComResult, @Tempo, 0);
END
GO

CREATE PROCEDURE dbo.UPDATE_RIEPILOGOINGRESSI
    @ID nvarchar(20),
    @Allarme int
AS
BEGIN
    SET NOCOUNT ON;
    IF EXISTS (SELECT VA_ID FROM dbo.ValoriAttuali WHERE VA_ID = @ID)
        UPDATE dbo.ValoriAttuali SET VA_Allarme = @Allarme WHERE VA_ID = @ID;
    ELSE
        INSERT INTO dbo.ValoriAttuali (VA_ID, VA_Valore, VA_ComResult, VA_Allarme) VALUES (@ID, 0, 0, @Allarme);
END
GO

CREATE PROCEDURE dbo.INSERT_ALLARMIATTIVI
    @DataOra nvarchar(20),
    @IDIngresso nvarchar(20),
    @TipoAll nvarchar(5),
    @Codice int,
    @Descr nvarchar(100),
    @NumAll int OUTPUT
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.AllarmiAttivi (AA_DataOra, AA_IDIngresso, AA_TipoAll, AA_Codice, AA_Descr, AA_Utente, AA_Note) VALUES (@DataOra, @IDIngresso, @TipoAll, @Codice, @Descr, 0, '');
    SET @NumAll = SCOPE_IDENTITY();
END
GO

-- One call sets one time: the acknowledgement (with its user and note) or the end.
CREATE PROCEDURE dbo.UPDATE_ALLARMIATTIVI
    @DataOraAcc nvarchar(20),
    @DataOraFine nvarchar(20),
    @IDAllarme int,
    @Utente int,
    @Note nvarchar(200)
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE dbo.AllarmiAttivi SET AA_DataOraAcc = @DataOraAcc, AA_Utente = @Utente, AA_Note = @Note WHERE AA_IDAllarme = @IDAllarme AND @DataOraAcc <> '';
    UPDATE dbo.AllarmiAttivi SET AA_DataOraFine = @DataOraFine WHERE AA_IDAllarme = @IDAllarme AND @DataOraFine <> '';
END
GO

-- Closes the alarm: an alarm not yet acknowledged is acknowledged now by @Utente, one not yet
-- ended ends now; the row then moves from AllarmiAttivi to StoricoAllarmi.
CREATE PROCEDURE dbo.INSERT_STORICOALLARMI
    @DataOra nvarchar(20),
    @IDAllarme int,
    @Utente int,
    @Note nvarchar(200)
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE dbo.AllarmiAttivi SET AA_DataOraAcc = @DataOra, AA_Utente = @Utente, AA_Note = @Note WHERE AA_IDAllarme = @IDAllarme AND AA_DataOraAcc IS NULL;
    UPDATE dbo.AllarmiAttivi SET AA_DataOraFine = @DataOra WHERE AA_IDAllarme = @IDAllarme AND AA_DataOraFine IS NULL;
    INSERT INTO dbo.StoricoAllarmi (SA_IDAllarme, SA_DataOra, SA_IDIngresso, SA_TipoAll, SA_DataOraAcc, SA_DataOraFine, SA_Codice, SA_Descr, SA_Utente, SA_Note) SELECT AA_IDAllarme, AA_DataOra, AA_IDIngresso, AA_TipoAll, AA_DataOraAcc, AA_DataOraFine, AA_Codice, AA_Descr, AA_Utente, AA_Note FROM dbo.AllarmiAttivi WHERE AA_IDAllarme = @IDAllarme;
    DELETE FROM dbo.AllarmiAttivi WHERE AA_IDAllarme = @IDAllarme;
END
GO

CREATE PROCEDURE dbo.INSERT_TEMPALLARMI
    @Inizio nvarchar(20),
    @Index int,
    @Ingresso nvarchar(20)
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.TempAllarmi (TA_IDIng, TA_All, TA_Inizio) VALUES (@Ingresso, @Index, @Inizio);
END
GO

CREATE PROCEDURE dbo.INSERT_RIPETIZIONEALLARMI
    @UltimoInvio nvarchar(20),
    @Tempo nvarchar(20),
    @Allarme int,
    @Ingresso nvarchar(20),
    @Valore float
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.RipetizioneAllarmi (RA_Ingresso, RA_Allarme, RA_UltimoInvio, RA_Tempo, RA_Valore) VALUES (@Ingresso, @Allarme, @UltimoInvio, @Tempo, @Valore);
END
GO

-- AZ_Tempo is when the action is due (ControllaAzioni), AZ_TempoAzione when its event happened.
CREATE PROCEDURE dbo.INSERT_AZIONI
    @Data nvarchar(20),
    @DataAzione nvarchar(20),
    @Ingresso nvarchar(20),
    @Allarme int,
    @Azione int,
    @Uscita nvarchar(20),
    @Valore float,
    @Descr nvarchar(100),
    @Tipo nvarchar(50)
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.Azioni (AZ_Tempo, AZ_TempoAzione, AZ_Ing, AZ_All, AZ_Azione, AZ_Uscita, AZ_Valore, AZ_Descr, AZ_Tipo) VALUES (@Data, @DataAzione, @Ingresso, @Allarme, @Azione, @Uscita, @Valore, @Descr, @Tipo);
END
GO

CREATE PROCEDURE dbo.UPDATE_AZIONE
    @Data nvarchar(20),
    @ID int
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE dbo.Azioni SET AZ_Tempo = @Data WHERE AZ_ID = @ID;
END
GO

-- A new command waits with CM_Risultato = 1 until the program runs it (UPDATE_COMANDO).
CREATE PROCEDURE dbo.INSERT_COMANDI
    @Tempo nvarchar(20),
    @Comando int,
    @Args varbinary(max),
    @NumCom int OUTPUT
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.Comandi (CM_Tempo, CM_Comando, CM_Args, CM_Risultato) VALUES (@Tempo, @Comando, @Args, 1);
    SET @NumCom = SCOPE_IDENTITY();
END
GO

CREATE PROCEDURE dbo.UPDATE_COMANDO
    @ID int,
    @Risultato int
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE dbo.Comandi SET CM_Risultato = @Risultato WHERE CM_ID = @ID;
END
GO

CREATE PROCEDURE dbo.INSERT_INTERVENTIMANUTENZIONE
    @TempoInizio nvarchar(20),
    @TempoFine nvarchar(20),
    @TipoSonda int,
    @ID nvarchar(20),
    @TipoIntervento int,
    @CalibrazioneAlterata bit,
    @ValiditaCalibrazione int,
    @Utente int,
    @Note nvarchar(500)
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.InterventiManutenzione (IM_TempoInizio, IM_TempoFine, IM_TipoSonda, IM_ID, IM_TipoIntervento, IM_CalibrazioneAlterata, IM_ValiditaCalibrazione, IM_Utente, IM_Note) VALUES (@TempoInizio, @TempoFine, @TipoSonda, @ID, @TipoIntervento, @CalibrazioneAlterata, @ValiditaCalibrazione, @Utente, @Note);
END
GO

CREATE PROCEDURE dbo.INSERT_SCADENZEMANUTENZIONE
    @Tempo nvarchar(20),
    @TipoSonda int,
    @ID nvarchar(20),
    @TipoScadenza int
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.ScadenzeManutenzione (SM_Tempo, SM_TipoSonda, SM_ID, SM_TipoScadenza) VALUES (@Tempo, @TipoSonda, @ID, @TipoScadenza);
END
GO

CREATE PROCEDURE dbo.UPDATE_SCADENZAMANUTENZIONE
    @Tempo nvarchar(20),
    @TipoSonda int,
    @ID nvarchar(20),
    @TipoScadenza int
AS
BEGIN
    SET NOCOUNT ON;
    IF EXISTS (SELECT SM_ID FROM dbo.ScadenzeManutenzione WHERE SM_TipoSonda = @TipoSonda AND SM_ID = @ID AND SM_TipoScadenza = @TipoScadenza)
        UPDATE dbo.ScadenzeManutenzione SET SM_Tempo = @Tempo WHERE SM_TipoSonda = @TipoSonda AND SM_ID = @ID AND SM_TipoScadenza = @TipoScadenza;
    ELSE
        INSERT INTO dbo.ScadenzeManutenzione (SM_Tempo, SM_TipoSonda, SM_ID, SM_TipoScadenza) VALUES (@Tempo, @TipoSonda, @ID, @TipoScadenza);
END
GO

CREATE PROCEDURE dbo.INSERT_STATOMANUTENZIONE
    @Tempo nvarchar(20),
    @TipoSonda int,
    @ID nvarchar(20),
    @Campo int,
    @Valore bit,
    @Utente int
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.StatoManutenzione (SN_Tempo, SN_TipoSonda, SN_ID, SN_Campo, SN_Valore, SN_Utente) VALUES (@Tempo, @TipoSonda, @ID, @Campo, @Valore, @Utente);
END
GO

CREATE PROCEDURE dbo.INSERT_NOTIFICAMANUTENZIONE
    @UltimaNotifica nvarchar(20),
    @TipoSonda int,
    @ID nvarchar(20),
    @TipoScadenza int
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.NotificaManutenzione (NM_UltimaNotifica, NM_TipoSonda, NM_ID, NM_TipoScadenza) VALUES (@UltimaNotifica, @TipoSonda, @ID, @TipoScadenza);
END
GO

CREATE PROCEDURE dbo.UPDATE_NOTIFICAMANUTENZIONE
    @UltimaNotifica nvarchar(20),
    @TipoSonda int,
    @ID nvarchar(20),
    @TipoScadenza int
AS
BEGIN
    SET NOCOUNT ON;
    UPDATE dbo.NotificaManutenzione SET NM_UltimaNotifica = @UltimaNotifica WHERE NM_TipoSonda = @TipoSonda AND NM_ID = @ID AND NM_TipoScadenza = @TipoScadenza;
END
GO

-- Synoptic pages (Modulo_Sinottici): a background image in Immagini\ and the elements placed on
-- it (SE_Tipo: 0 input, 1 link to another page, 2 output command; SE_Azione the command).
CREATE TABLE dbo.Sinottici (
    SI_ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    SI_Descrizione nvarchar(50) NULL,
    SI_Immagine nvarchar(255) NULL
)
GO

CREATE TABLE dbo.SinotticiElementi (
    SE_Sinottico nvarchar(50) NOT NULL,
    SE_Tipo int NULL,
    SE_ID nvarchar(50) NULL,
    SE_X int NULL,
    SE_Y int NULL,
    SE_Azione int NULL
)
GO

-- Web site settings (WebConf.cSettings): one row.
CREATE TABLE dbo.WebServerSettings (
    WS_MainRefresh int NULL,
    WS_ShortCommandTimeout int NULL,
    WS_LongCommandTimeout int NULL
)
GO

CREATE PROCEDURE dbo.INSERT_SINOTTICI
    @Descrizione nvarchar(50),
    @Immagine nvarchar(255)
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.Sinottici (SI_Descrizione, SI_Immagine) VALUES (@Descrizione, @Immagine);
END
GO

CREATE PROCEDURE dbo.INSERT_SINOTTICIELEMENTI
    @Sinottico nvarchar(50),
    @Tipo int,
    @ID nvarchar(50),
    @X int,
    @Y int,
    @Azione int
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.SinotticiElementi (SE_Sinottico, SE_Tipo, SE_ID, SE_X, SE_Y, SE_Azione) VALUES (@Sinottico, @Tipo, @ID, @X, @Y, @Azione);
END
GO

CREATE PROCEDURE dbo.INSERT_WEBSERVERSETTINGS
    @MainRefresh int,
    @ShortCommandTimeout int,
    @LongCommandTimeout int
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO dbo.WebServerSettings (WS_MainRefresh, WS_ShortCommandTimeout, WS_LongCommandTimeout) VALUES (@MainRefresh, @ShortCommandTimeout, @LongCommandTimeout);
END
GO
