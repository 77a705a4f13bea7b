Namespace Global.Wspolne_RALSAZA

    ''' <summary>
    ''' Chooses the output form for dt2str; the patterns are in the trailing comments.
    ''' </summary>
    Public Enum Daty2StrEnum
        Dt2StrPolska   'dd.MM.yyyy
        Dt2StrSQL      '''yyyyMMdd HH:mm:ss'''
        Dt2StrSQLCast  'CAST('yyyyMMdd HH:mm:ss' AS DATETIME)
    End Enum

    Public Module PomocTransform

        Public Function dt2str(ByVal Data As Date, ByVal Rodzaj As Daty2StrEnum) As String
            Select Case Rodzaj
                Case Daty2StrEnum.Dt2StrSQL
                    ' Invariant culture keeps the separators fixed whatever the system culture is.
                    ' The yyyyMMdd form is read the same way by SQL Server under any language
                    ' setting.
                    Return "'" & Data.ToString("yyyyMMdd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "'"
                Case Daty2StrEnum.Dt2StrSQLCast
                    ' Wraps the quoted SQL form, so CAST('yyyyMMdd HH:mm:ss' AS DATETIME) is
                    ' produced.
                    Return "CAST(" & dt2str(Data, Daty2StrEnum.Dt2StrSQL) & " AS DATETIME)"
                Case Else
                    ' Any other value, Dt2StrPolska included, takes this format.
                    Return Data.ToString("dd.MM.yyyy", Globalization.CultureInfo.InvariantCulture)
            End Select
        End Function

        ''' <summary>Tekst do wstawienia między apostrofy w SQL (apostrof podwojony).</summary>
        Public Function str2sql(ByVal Tekst As String) As String
            ' Nothing becomes "", so str2sqlQuot gives '' unless NullGdyPusty is set.
            If Tekst Is Nothing Then Return ""
            ' Example: a'b becomes a''b.
            Return Tekst.Replace("'", "''")
        End Function

        ''' <summary>Tekst w apostrofach dla SQL; NullGdyPusty - pusty tekst jako NULL.</summary>
        Public Function str2sqlQuot(ByVal Tekst As String, Optional ByVal NullGdyPusty As Boolean = False) As String
            If NullGdyPusty AndAlso String.IsNullOrEmpty(Tekst) Then Return "NULL"
            Return "'" & str2sql(Tekst) & "'"
        End Function

        Public Function NewLine(Optional ByVal Ile As Integer = 1) As String
            ' Zero or a negative count gives "" through Math.Max; NewLine(2) gives two CRLF pairs.
            Return String.Concat(Enumerable.Repeat(vbCrLf, Math.Max(Ile, 0)))
        End Function

    End Module

End Namespace
