-- Ustawienia programu (Konfiguracja_RALSAZA): jeden wiersz na numer programu i zestaw konfiguracji.
CREATE TABLE dbo.zgt_Konfiguracja (kfg_Program int NOT NULL, kfg_Zestaw int NOT NULL,
  kfg_VBool1 bit, kfg_VBool2 bit, kfg_VBool3 bit, kfg_VBool4 bit, kfg_VBool5 bit, kfg_VBool6 bit, kfg_VBool7 bit, kfg_VBool8 bit, kfg_VBool9 bit,
  kfg_VInt1 int, kfg_VInt2 int, kfg_VInt3 int, kfg_VInt4 int, kfg_VInt5 int, kfg_VInt6 int,
  kfg_VStr1 nvarchar(255), kfg_VStr5 nvarchar(255), kfg_VMoney4 money,
  PRIMARY KEY (kfg_Program, kfg_Zestaw))
GO
-- Początek czasowej wersji próbnej, zapisywany przy pierwszym uruchomieniu programu na tej bazie.
CREATE TABLE dbo.zgt_Proba (prb_Program int NOT NULL PRIMARY KEY, prb_DataStartu datetime NOT NULL)
