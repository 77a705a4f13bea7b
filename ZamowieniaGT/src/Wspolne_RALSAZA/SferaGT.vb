Namespace Global.Wspolne_RALSAZA

    Public Module SferaGT

        ''' <summary>Grupa flag (fl__Flagi.flg_IdGrupy) dla typu dokumentu (dok_Typ); -1 gdy typ bez flag.</summary>
        Public Function relacja_dok_typ_fl_grupy(ByVal DokTyp As Integer) As Integer
            Select Case DokTyp
                Case 2, 4, 62 : Return 4   'FS, RS, FM
                Case 21 : Return 6         'PA
                Case 14 : Return 7         'ZW
                Case 16 : Return 8         'ZK
                Case 15 : Return 9         'ZD
                Case 1, 3 : Return 10      'FZ, RZ
                Case 9, 11, 13 : Return 12 'MM, WZ, RW
                Case 10, 12 : Return 13    'PZ, PW
                Case Else : Return -1
            End Select
        End Function

    End Module

End Namespace
