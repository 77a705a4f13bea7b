-- Stand-in for the InsERT Subiekt GT database: the tables Zamówienia GT, the maker's code and the Sfera stand-in use (SQLite, SQL Server type names).
-- Ids are INTEGER PRIMARY KEY (SQLite rowid): insert without the id and read SCOPE_IDENTITY(), or give one. Dates as text 'yyyy-MM-dd HH:mm:ss'.

-- Podmiot (firma), wersja bazy, operatorzy, sesje
CREATE TABLE pd__Podmiot (pd_Id INTEGER PRIMARY KEY, pd_Nazwa nvarchar(100) NOT NULL, pd_NazwaPelna nvarchar(250), pd_NIP varchar(20),
  pd_Adres nvarchar(100), pd_KodPocztowy varchar(10), pd_Miejscowosc nvarchar(50));
CREATE TABLE sys_Wersja (sw_Id INTEGER PRIMARY KEY, sw_Numer int NOT NULL, sw_Tekst varchar(20));
CREATE TABLE pd_Uzytkownik (uz_Id INTEGER PRIMARY KEY, uz_Nazwisko nvarchar(51) NOT NULL, uz_Imie nvarchar(30) NOT NULL DEFAULT '',
  uz_Identyfikator nvarchar(20) NOT NULL, uz_Haslo varchar(200) NOT NULL DEFAULT '', uz_Aktywny bit NOT NULL DEFAULT 1);
CREATE TABLE pd_Sesja (ses_Id INTEGER PRIMARY KEY, ses_UzytkId int NOT NULL, ses_Aplikacja int NOT NULL, ses_Stanowisko nvarchar(50),
  ses_Spid int, ses_Start datetime);

-- Magazyny
CREATE TABLE sl_Magazyn (mag_Id INTEGER PRIMARY KEY, mag_Symbol nvarchar(10) NOT NULL, mag_Nazwa nvarchar(50) NOT NULL, mag_Status int NOT NULL DEFAULT 1);
CREATE TABLE sl_MagazynProfil (pf_Id INTEGER PRIMARY KEY, pf_IdObiektu int NOT NULL, pf_IdUzytkownika int NOT NULL);

-- Kontrahenci i adresy
CREATE TABLE kh__Kontrahent (kh_Id INTEGER PRIMARY KEY, kh_Symbol nvarchar(20) NOT NULL, kh_NIP varchar(20), kh_IdAdresu int,
  kh_IdFormaP int, kh_Waluta varchar(3));
CREATE TABLE adr__Ewid (adr_Id INTEGER PRIMARY KEY, adr_IdObiektu int, adr_TypAdresu int NOT NULL, adr_Symbol nvarchar(20),
  adr_Nazwa nvarchar(100), adr_NazwaPelna nvarchar(250), adr_Adres nvarchar(100), adr_Kod varchar(10), adr_Miejscowosc nvarchar(50),
  adr_IdHistoria int);
CREATE TABLE adr_Historia (adrh_Id INTEGER PRIMARY KEY, adrh_IdAdresu int, adrh_Symbol nvarchar(20), adrh_Nazwa nvarchar(100),
  adrh_NazwaPelna nvarchar(250), adrh_Adres nvarchar(100), adrh_Kod varchar(10), adrh_Miejscowosc nvarchar(50), adrh_NIP varchar(20));

-- Towary, stany, stawki VAT
CREATE TABLE tw__Towar (tw_Id INTEGER PRIMARY KEY, tw_Symbol nvarchar(20) NOT NULL, tw_Nazwa nvarchar(50) NOT NULL, tw_Rodzaj int NOT NULL,
  tw_JednMiary nvarchar(10) NOT NULL, tw_IdVatSp int, tw_IdVatZak int, tw_IdOpakowanie int, tw_CenaNetto money, tw_CenaBrutto money,
  tw_CenaZakupu money);
CREATE TABLE tw_Stan (st_TowId int NOT NULL, st_MagId int NOT NULL, st_Stan decimal(12,4) NOT NULL DEFAULT 0,
  st_StanRez decimal(12,4) NOT NULL DEFAULT 0, PRIMARY KEY (st_TowId, st_MagId));
CREATE TABLE sl_StawkaVAT (vat_Id INTEGER PRIMARY KEY, vat_Symbol varchar(5) NOT NULL, vat_Nazwa nvarchar(30), vat_Stawka money NOT NULL);

-- Waluty i kursy
CREATE TABLE sl_Waluta (wl_Symbol varchar(3) PRIMARY KEY, wl_Nazwa nvarchar(30), wl_LiczbaJednostek int NOT NULL DEFAULT 1);
CREATE TABLE sl_WalutaBank (wbn_Id INTEGER PRIMARY KEY, wbn_Nazwa nvarchar(50) NOT NULL, wbn_Podstawowy bit NOT NULL DEFAULT 0);
CREATE TABLE sl_WalutaTabelaKursow (wtk_Id INTEGER PRIMARY KEY, wtk_IdBanku int NOT NULL, wtk_Nazwa nvarchar(30), wtk_Data datetime NOT NULL);
CREATE TABLE sl_WalutaKurs (wk_Id INTEGER PRIMARY KEY, wk_IdTabeli int NOT NULL, wk_Symbol varchar(3) NOT NULL, wk_Data datetime NOT NULL,
  wk_Zakup decimal(10,4), wk_Sprzedaz decimal(10,4), wk_Sredni decimal(10,4));

-- Parametry dokumentów i numeracji, formy płatności, parametry sprzedaży
CREATE TABLE dok_Parametr (dkp_Id INTEGER PRIMARY KEY, dkp_Typ int NOT NULL, dkp_PodTyp int NOT NULL, dkp_WalutaKursTyp int NOT NULL,
  dkp_PobierajOstatniKurs bit NOT NULL, dkp_TypDatyKursu int NOT NULL);
CREATE TABLE nr_Parametr (np_Id INTEGER PRIMARY KEY, np_Typ int NOT NULL, np_NrRoz bit NOT NULL DEFAULT 0);
CREATE TABLE sl_FormaPlatnosci (fp_Id INTEGER PRIMARY KEY, fp_Nazwa nvarchar(50) NOT NULL, fp_Typ int NOT NULL, fp_Termin int,
  fp_Aktywna bit NOT NULL DEFAULT 1);
CREATE TABLE su_Parametr (su_Id INTEGER PRIMARY KEY, su_PlatOdr bit, su_KartaSpr bit, su_KartaSprId int, su_KartaZak bit, su_KartaZakId int,
  su_KredytSpr bit, su_KredytSprId int, su_PrzelewSpr bit, su_PrzelewZak bit);

-- Flagi, kategorie, pola własne
CREATE TABLE fl__Flagi (flg_Id INTEGER PRIMARY KEY, flg_IdGrupy int NOT NULL, flg_Numer int NOT NULL, flg_Text nvarchar(50) NOT NULL);
CREATE TABLE fl_Wartosc (flw_Id INTEGER PRIMARY KEY, flw_IdGrupyFlag int NOT NULL, flw_IdFlagi int NOT NULL, flw_IdObiektu int NOT NULL,
  flw_Komentarz nvarchar(1000));
CREATE TABLE sl_Kategoria (kat_Id INTEGER PRIMARY KEY, kat_Nazwa nvarchar(50) NOT NULL);
CREATE TABLE gt__Obiekt (gto_Id INTEGER PRIMARY KEY, gto_Nazwa nvarchar(50) NOT NULL);
CREATE TABLE pw_Pole (pwp_Id INTEGER PRIMARY KEY, pwp_TypObiektu int NOT NULL, pwp_Typ int NOT NULL, pwp_Pole varchar(30) NOT NULL,
  pwp_Nazwa nvarchar(50) NOT NULL);
CREATE TABLE pw_Dane (pwd_Id INTEGER PRIMARY KEY, pwd_TypObiektu int NOT NULL, pwd_IdObiektu int NOT NULL, pwd_Tekst01 nvarchar(100),
  pwd_Kontrahent01 int, pwd_Kontrahent02 int);

-- Wzorce wydruku
CREATE TABLE wy_Wzorzec (wzw_Id INTEGER PRIMARY KEY, wzw_Typ int NOT NULL, wzw_Nazwa nvarchar(100) NOT NULL, wzw_IloscKopii int NOT NULL DEFAULT 1,
  wzw_Widoczny bit NOT NULL DEFAULT 1, wzw_Zablokowany bit NOT NULL DEFAULT 0, wzw_TypPliku int NOT NULL DEFAULT 0);
CREATE TABLE wy_WzDomyslny (wzd_Id INTEGER PRIMARY KEY, wzd_Typ int NOT NULL, wzd_WzorzecId int NOT NULL, wzd_NazwaKomputera nvarchar(50) NOT NULL DEFAULT '');

-- Urządzenia fiskalne
CREATE TABLE uf_Sterownik (ust_Id INTEGER PRIMARY KEY, ust_Nazwa nvarchar(50), ust_Typ int NOT NULL, ust_Stanowisko nvarchar(50));
CREATE TABLE uf_Urzadzenie (uur_Id INTEGER PRIMARY KEY, uur_IdSterownik int NOT NULL, uur_Nazwa nvarchar(50));
CREATE TABLE uf_Konfiguracja (uko_Id INTEGER PRIMARY KEY, uko_IdUrzadzenie int NOT NULL, uko_Nazwa nvarchar(50) NOT NULL, uko_Komputer nvarchar(50) NOT NULL DEFAULT '',
  uko_Niefiskalne bit NOT NULL DEFAULT 0, uko_Usunieta bit NOT NULL DEFAULT 0, uko_Siec bit NOT NULL DEFAULT 0);
CREATE TABLE uf_KonfiguracjaProfil (ukp_Id INTEGER PRIMARY KEY, ukp_KonfiguracjaId int NOT NULL, ukp_UzytkId int NOT NULL);

-- Dokumenty i pozycje
CREATE TABLE dok__Dokument (dok_Id INTEGER PRIMARY KEY, dok_Typ int NOT NULL, dok_PodTyp int NOT NULL DEFAULT 0, dok_MagId int,
  dok_Nr int, dok_NrRoz varchar(3), dok_NrPelny varchar(30), dok_NrPelnyOryg varchar(30),
  dok_DataWyst datetime, dok_TerminRealizacji datetime, dok_PlatTermin datetime,
  dok_PlatnikId int, dok_PlatnikAdreshId int, dok_OdbiorcaId int, dok_OdbiorcaAdreshId int, dok_AdresDostawyId int,
  dok_WartNetto money NOT NULL DEFAULT 0, dok_WartVat money NOT NULL DEFAULT 0, dok_WartBrutto money NOT NULL DEFAULT 0,
  dok_KwGotowka money NOT NULL DEFAULT 0, dok_KwKarta money NOT NULL DEFAULT 0, dok_KartaId int, dok_KwDoZaplaty money NOT NULL DEFAULT 0,
  dok_KwKredyt money NOT NULL DEFAULT 0, dok_KredytId int, dok_KwPrzelew money NOT NULL DEFAULT 0,
  dok_Waluta varchar(3) NOT NULL DEFAULT 'PLN', dok_WalutaKurs decimal(10,4) NOT NULL DEFAULT 1, dok_WalutaLiczbaJednostek int NOT NULL DEFAULT 1,
  dok_WalutaDataKursu datetime, dok_CenyTyp int NOT NULL DEFAULT 1, dok_RodzajOperacjiVat int NOT NULL DEFAULT 0, dok_TransakcjaKod int,
  dok_WSTOPanstwoKonsumentaId int, dok_WSTOPanstwoRozpoczeciaWysylkiId int, dok_WSTOInformacjeDodatkowe nvarchar(255),
  dok_CesjaPlatnosci bit NOT NULL DEFAULT 0, dok_Status int NOT NULL DEFAULT 1, dok_StatusEx int NOT NULL DEFAULT 0,
  dok_DoDokId int, dok_DoDokNrPelny varchar(30), dok_DoDokDataWyst datetime,
  dok_KatId int, dok_Uwagi nvarchar(500), dok_KwZrealizowano money NOT NULL DEFAULT 0);
CREATE TABLE dok_Pozycja (ob_Id INTEGER PRIMARY KEY, ob_DokHanId int, ob_DokMagId int, ob_DokHanLp int, ob_DokMagLp int,
  ob_TowId int, ob_TowRodzaj int NOT NULL DEFAULT 1, ob_Znak smallint NOT NULL DEFAULT 1, ob_Ilosc decimal(12,4) NOT NULL, ob_Jm nvarchar(10),
  ob_CenaNetto money NOT NULL DEFAULT 0, ob_CenaBrutto money NOT NULL DEFAULT 0, ob_CenaWaluta money NOT NULL DEFAULT 0,
  ob_CenaNettoPoRab money NOT NULL DEFAULT 0, ob_CenaBruttoPoRab money NOT NULL DEFAULT 0, ob_Rabat money NOT NULL DEFAULT 0,
  ob_VatId int, ob_VatProc money NOT NULL DEFAULT 0, ob_WartNetto money NOT NULL DEFAULT 0, ob_WartVat money NOT NULL DEFAULT 0,
  ob_WartBrutto money NOT NULL DEFAULT 0, ob_CenaMag money NOT NULL DEFAULT 0, ob_WartMag money NOT NULL DEFAULT 0,
  ob_Opis nvarchar(500), ob_PKWiU varchar(20), ob_DoId int);
CREATE INDEX ix_ob_DokHanId ON dok_Pozycja (ob_DokHanId);
CREATE INDEX ix_ob_DokMagId ON dok_Pozycja (ob_DokMagId);
CREATE INDEX ix_flw_IdObiektu ON fl_Wartosc (flw_IdObiektu);
