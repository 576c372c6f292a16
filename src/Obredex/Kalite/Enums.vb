' Numeric codes for an operator's active or passive state and a meeting's lifecycle stages.
Namespace Obredex.Kalite
    Public Class Enums
        Enum OpratorState
            Aktif = 1
            Pasif = 0
        End Enum


        Enum ToplantiDurum
            Aktif = 1
            Yayinlandi = 2
            Iptal = 3
            Sonuclandi = 4
        End Enum

    End Class

End Namespace
