-- Widok listy dokumentów Zamówień GT: dok__Dokument ze statusem realizacji (statusreal), rezerwacji (statusrez),
-- dokumentem powiązanym (pow_*) i wartością zrealizowaną (zre_KwWartosc, brutto w PLN).
-- statusreal dla ZK/ZD: 5 niezrealizowane, 1 częściowo, 2 zrealizowane, 3/4 to samo dla zamówień zaliczkowych (PodTyp 1); inne dokumenty 0.
-- dok_Status zamówień: 5 bez rezerwacji, 6 zarezerwowane, 8 zrealizowane; częściowa realizacja to dok_KwZrealizowano > 0.
CREATE VIEW dbo.vwDok4ZamGrid AS
SELECT D.dok_Id, D.dok_Typ, D.dok_PodTyp, D.dok_MagId, D.dok_Nr, D.dok_NrRoz, D.dok_NrPelny, D.dok_NrPelnyOryg, D.dok_DataWyst,
  D.dok_TerminRealizacji, D.dok_PlatTermin, D.dok_PlatnikId, D.dok_PlatnikAdreshId, D.dok_OdbiorcaId, D.dok_OdbiorcaAdreshId,
  D.dok_WartNetto, D.dok_WartBrutto, D.dok_Waluta, D.dok_WalutaKurs, D.dok_CenyTyp, D.dok_RodzajOperacjiVat, D.dok_Status, D.dok_StatusEx,
  D.dok_KwGotowka, D.dok_KwKarta, D.dok_KartaId, D.dok_KwDoZaplaty, D.dok_KwKredyt, D.dok_KredytId, D.dok_KwPrzelew,
  D.dok_KatId, D.dok_Uwagi, D.dok_DoDokId, D.dok_DoDokNrPelny,
  CAST(CASE WHEN D.dok_Typ IN (15,16) THEN
    CASE WHEN D.dok_Status=8 THEN CASE WHEN D.dok_PodTyp=1 THEN 4 ELSE 2 END
         WHEN D.dok_KwZrealizowano>0 THEN CASE WHEN D.dok_PodTyp=1 THEN 3 ELSE 1 END
         ELSE 5 END
  ELSE 0 END AS INT) AS statusreal,
  CAST(CASE WHEN D.dok_Typ IN (15,16) AND D.dok_Status=6 THEN 1 ELSE 0 END AS INT) AS statusrez,
  CAST(ISNULL(P.dok_NrPelny, ISNULL(D.dok_DoDokNrPelny,
    (SELECT TOP 1 R.dok_NrPelny FROM dbo.dok__Dokument R WHERE R.dok_DoDokId=D.dok_Id ORDER BY R.dok_Id DESC))) AS VARCHAR(30)) AS pow_NrPelny,
  CAST(ISNULL(P.dok_DataWyst, ISNULL(D.dok_DoDokDataWyst,
    (SELECT TOP 1 R.dok_DataWyst FROM dbo.dok__Dokument R WHERE R.dok_DoDokId=D.dok_Id ORDER BY R.dok_Id DESC))) AS DATETIME) AS pow_DataWyst,
  CAST(CASE WHEN D.dok_Typ IN (15,16) AND D.dok_Status=8 THEN D.dok_WartBrutto ELSE D.dok_KwZrealizowano END AS MONEY) AS zre_KwWartosc
FROM dbo.dok__Dokument D LEFT JOIN dbo.dok__Dokument P ON P.dok_Id=D.dok_DoDokId
