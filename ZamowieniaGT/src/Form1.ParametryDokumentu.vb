' Turns a document kind number into the settings used for that kind of document, and creates a new
' document of a given kind. The shared PodajParametryDokumentu fills a ParametryDokumentu in two
' steps. First it can translate a source code into a kind number. Then one Select sets the type
' codes, mnemonic, template type, flag type, custom field types and price and payment options.
' TworzDokument uses the same 0-18 kind numbering, so one kind number picks both the settings and
' the matching new SuDokument.
Imports InsERT

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Globalne dane"
    ''' <summary>
    ''' Builds the setup for one document kind. With Zrodlowy = False, RodzajDokumentu is already a
    ''' kind 0-18 as numbered in the second Select. With Zrodlowy = True it is a source code 0-15
    ''' that is first translated to such a kind. Any number that ends up outside 0-18 (other than
    ''' 99) returns an object with only DokRodzajZamGT set, and the rest keeps the
    ''' ParametryDokumentu defaults. Example: (3, True) gives kind 1, so DokTyp 4, Mnemonik "RS" and
    ''' WzorzecTyp 102, while DokRodzajZamGT stays 3.
    ''' </summary>
    Public Shared Function PodajParametryDokumentu(ByVal RodzajDokumentu As Integer, ByVal Zrodlowy As Boolean) As ParametryDokumentu
        Dim Parametry As ParametryDokumentu = New ParametryDokumentu
        ' This is stored before the translation below, so DokRodzajZamGT keeps the caller's
        ' number. Example: (8, True) stores 8 here, while the settings built are those of kind 6,
        ' RW.
        Parametry.DokRodzajZamGT = RodzajDokumentu

        ' With Zrodlowy = False the number goes straight to the second Select. A source code
        ' passed this way picks a different kind: 3 would give PAi instead of RS.
        If (Zrodlowy) Then
            ' A number that matches no case here is left as it is and then read as a kind number.
            ' Example: (16, True) falls through unchanged and gets the FSd settings, and (20,
            ' True) gets only DokRodzajZamGT.
            Select Case RodzajDokumentu
                Case 0 : RodzajDokumentu = 13
                Case 1 : RodzajDokumentu = 12
                Case 2 : RodzajDokumentu = 0
                Case 3 : RodzajDokumentu = 1
                Case 4 : RodzajDokumentu = 2
                ' Source code 5 has no kind of its own among 0-18. Its settings are all made here,
                ' and 99 is set because the second Select has no case for it, so nothing below
                ' overwrites them.
                Case 5
                    RodzajDokumentu = 99
                    Parametry.DokTyp = 14
                    Parametry.DokPTyp = 0
                    Parametry.Mnemonik = "ZW"
                    Parametry.WzorzecTyp = 105
                    Parametry.FlagaTyp = 7
                    Parametry.FiskalizacjaDostepna = False
                    ' Every call builds a new list, so a caller that changes TypyPolaWlasnego does
                    ' not change the lists handed out by other calls.
                    Parametry.TypyPolaWlasnego = New List(Of Integer) From {-31, -46}
                    Parametry.RealizacjaPLN = True
                    Parametry.RodzajCeny = 1
                ' Two source codes can share one kind. Only DokRodzajZamGT still tells 6 from 7,
                ' and likewise 11 from 12 below.
                Case 6, 7 : RodzajDokumentu = 4
                Case 8 : RodzajDokumentu = 6 'RW
                Case 9 : RodzajDokumentu = 7 'MM
                Case 10 : RodzajDokumentu = 8
                Case 11, 12 : RodzajDokumentu = 9
                Case 13 : RodzajDokumentu = 11 'PW
                Case 14 : RodzajDokumentu = 15 'FM
                Case 15 : RodzajDokumentu = 18 'RZ
            End Select
        End If

        ' Each case sets only some properties, and anything left unset keeps its
        ' ParametryDokumentu default. For example, JestKontrahent is set to False only for kinds
        ' 2, 6, 7 and 11, and JestFormaPlatnosci is set only for kinds 4-12, 17 and 18.
        Select Case RodzajDokumentu
            Case 0 'FS
                Parametry.DokTyp = 2
                Parametry.DokPTyp = 0
                Parametry.Mnemonik = "FS"
                Parametry.WzorzecTyp = 101
                Parametry.FlagaTyp = 4
                Parametry.FiskalizacjaDostepna = True
                ' Kind 16 (FSd) uses this same field list and WzorzecTyp 101. It differs only in
                ' DokPTyp 1 and in leaving FiskalizacjaDostepna unset.
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-2, -32, -135, -33, -34}
            Case 1 'RS
                Parametry.DokTyp = 4
                Parametry.DokPTyp = 0
                Parametry.Mnemonik = "RS"
                Parametry.FlagaTyp = 4
                Parametry.WzorzecTyp = 102
                Parametry.FiskalizacjaDostepna = True
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-28}
            Case 2 'PA
                Parametry.DokTyp = 21
                Parametry.DokPTyp = 0
                Parametry.Mnemonik = "PA"
                Parametry.WzorzecTyp = 103
                Parametry.FlagaTyp = 6
                Parametry.JestKontrahent = False
                Parametry.FiskalizacjaDostepna = True
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-9, -16}
                Parametry.RodzajCeny = 1
            ' Compared with PA, this case changes DokPTyp to 2 and WzorzecTyp to 104, and it does
            ' not set JestKontrahent to False.
            Case 3 'PAi
                Parametry.DokTyp = 21
                Parametry.DokPTyp = 2
                Parametry.Mnemonik = "PAi"
                Parametry.FlagaTyp = 6
                Parametry.WzorzecTyp = 104
                Parametry.FiskalizacjaDostepna = True
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-9, -16}
                Parametry.RodzajCeny = 1
            Case 4 'WZ
                Parametry.DokTyp = 11
                Parametry.DokPTyp = 0
                Parametry.Mnemonik = "WZ"
                Parametry.FlagaTyp = 12
                Parametry.WzorzecTyp = 121
                ' The warehouse kinds (4-7, 9-11) and ZD set JestFormaPlatnosci to 0, while FZ,
                ' FZRR and RZ set it to 2.
                Parametry.JestFormaPlatnosci = 0
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-4, -44, -45}
                Parametry.RealizacjaPLN = True
                Parametry.RodzajCeny = 0
            ' Unlike WZ, this case sets neither RealizacjaPLN nor RodzajCeny, so both keep their
            ' defaults. PZv differs from PZ in the same way.
            Case 5 'WZv
                Parametry.DokTyp = 11
                Parametry.DokPTyp = 2
                Parametry.Mnemonik = "WZv"
                Parametry.WzorzecTyp = 122
                Parametry.FlagaTyp = 12
                Parametry.JestFormaPlatnosci = 0
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-4, -44, -45}
            Case 6 'RW
                Parametry.DokTyp = 13
                Parametry.DokPTyp = 0
                Parametry.Mnemonik = "RW"
                Parametry.WzorzecTyp = 124
                Parametry.FlagaTyp = 12
                Parametry.JestFormaPlatnosci = 0
                Parametry.RealizacjaPLN = True
                Parametry.JestKontrahent = False
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-6}
                Parametry.RodzajCeny = 0
            Case 7 'MM
                Parametry.DokTyp = 9
                Parametry.DokPTyp = 0
                Parametry.WzorzecTyp = 126
                Parametry.FlagaTyp = 12
                Parametry.Mnemonik = "MM"
                Parametry.JestFormaPlatnosci = 0
                Parametry.RealizacjaPLN = True
                Parametry.JestKontrahent = False
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-27}
                Parametry.RodzajCeny = 0
            Case 8 'FZ
                Parametry.DokTyp = 1
                Parametry.DokPTyp = 0
                Parametry.Mnemonik = "FZ"
                Parametry.WzorzecTyp = 111
                Parametry.FlagaTyp = 10
                Parametry.JestFormaPlatnosci = 2
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-1, -36}
            Case 9 'PZ
                Parametry.DokTyp = 10
                Parametry.DokPTyp = 0
                Parametry.Mnemonik = "PZ"
                Parametry.WzorzecTyp = 128
                Parametry.FlagaTyp = 13
                Parametry.JestFormaPlatnosci = 0
                Parametry.RealizacjaPLN = True
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-3, -42, -43}
                Parametry.RodzajCeny = 0
            Case 10 'PZv
                Parametry.DokTyp = 10
                Parametry.DokPTyp = 2
                Parametry.Mnemonik = "PZv"
                Parametry.WzorzecTyp = 129
                Parametry.FlagaTyp = 13
                Parametry.JestFormaPlatnosci = 0
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-3, -42, -43}
            Case 11 'PW
                Parametry.DokTyp = 12
                Parametry.DokPTyp = 0
                Parametry.Mnemonik = "PW"
                Parametry.WzorzecTyp = 130
                Parametry.FlagaTyp = 13
                Parametry.JestFormaPlatnosci = 0
                Parametry.RealizacjaPLN = True
                Parametry.JestKontrahent = False
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-5}
                Parametry.RodzajCeny = 0
            Case 12 'ZD
                Parametry.DokTyp = 15
                Parametry.DokPTyp = 0
                Parametry.Mnemonik = "ZD"
                Parametry.WzorzecTyp = 115
                Parametry.FlagaTyp = 9
                Parametry.JestFormaPlatnosci = 0
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-7}
            Case 13 'ZK
                Parametry.DokTyp = 16
                Parametry.DokPTyp = 0
                Parametry.Mnemonik = "ZK"
                Parametry.WzorzecTyp = 106
                Parametry.FlagaTyp = 8
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-8}
            ' This case shares DokTyp 16, FlagaTyp 8 and the field list with ZK. Only DokPTyp 1,
            ' the mnemonic and WzorzecTyp 24 differ.
            Case 14 'ZKzal
                Parametry.DokTyp = 16
                Parametry.DokPTyp = 1
                Parametry.Mnemonik = "ZKzal"
                Parametry.WzorzecTyp = 24
                Parametry.FlagaTyp = 8
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-8}
            Case 15 'FM
                Parametry.DokTyp = 62
                Parametry.DokPTyp = 0
                Parametry.Mnemonik = "FM"
                Parametry.WzorzecTyp = 185
                Parametry.FlagaTyp = 4
                Parametry.FiskalizacjaDostepna = True
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-135}
            Case 16 'FSd
                Parametry.DokTyp = 2
                Parametry.DokPTyp = 1
                Parametry.Mnemonik = "FSd"
                Parametry.WzorzecTyp = 101
                Parametry.FlagaTyp = 4
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-2, -32, -135, -33, -34}
            Case 17 'FZRR
                Parametry.DokTyp = 1
                Parametry.DokPTyp = 1
                Parametry.Mnemonik = "FZRR"
                Parametry.WzorzecTyp = 112
                Parametry.FlagaTyp = 10
                Parametry.JestFormaPlatnosci = 2
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-35}
            Case 18 'RZ - Rachunek
                Parametry.DokTyp = 3
                Parametry.DokPTyp = 0
                Parametry.Mnemonik = "RZ"
                Parametry.WzorzecTyp = 113
                Parametry.FlagaTyp = 10
                Parametry.JestFormaPlatnosci = 2
                Parametry.TypyPolaWlasnego = New List(Of Integer) From {-29}
        End Select

        ' Every path reaches this line, so a caller always gets an object back. For an unknown
        ' number only DokRodzajZamGT is set.
        Return Parametry
    End Function
#End Region

#Region "Rozwiazywanie dokumentow"

    ''' <summary>
    ''' Expects a kind number 0-18 in the numbering of the second Select in PodajParametryDokumentu,
    ''' not a source code. Each case returns what the DokManager Dodaj member for that mnemonic
    ''' returns.
    ''' </summary>
    Private Function TworzDokument(ByVal RodzajDokumentu As Integer) As SuDokument
        ' Any number outside 0-18 matches no case, so the function returns Nothing. This includes
        ' 99, the value that source code 5 (ZW) is translated to.
        TworzDokument = Nothing

        Select Case RodzajDokumentu
            Case 0
                Return OSF.DokManager.DodajFS
            Case 1
                Return OSF.DokManager.DodajRS
            Case 2
                Return OSF.DokManager.DodajPA
            Case 3
                Return OSF.DokManager.DodajPAi
            Case 4
                Return OSF.DokManager.DodajWZ
            Case 5
                Return OSF.DokManager.DodajWZv
            Case 6
                Return OSF.DokManager.DodajRW
            Case 7
                Return OSF.DokManager.DodajMM
            Case 8
                Return OSF.DokManager.DodajFZ
            Case 9
                Return OSF.DokManager.DodajPZ
            Case 10
                Return OSF.DokManager.DodajPZv
            Case 11
                Return OSF.DokManager.DodajPW
            Case 12
                Return OSF.DokManager.DodajZD
            Case 13
                Return OSF.DokManager.DodajZK
            Case 14
                Return OSF.DokManager.DodajZKzal
            Case 15
                Return OSF.DokManager.DodajFM
            Case 16
                Return OSF.DokManager.DodajFSd
            Case 17
                ' Kind 17 is the one with mnemonic FZRR in PodajParametryDokumentu, and it is
                ' created here through DodajRR.
                Return OSF.DokManager.DodajRR
            Case 18
                Return OSF.DokManager.DodajRZ
        End Select
    End Function


#End Region

End Class
