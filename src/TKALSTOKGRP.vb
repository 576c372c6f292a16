''' <summary>
''' Plain data holder pairing an integer id and group number with one text field, each defaulting to
''' zero or empty.
''' </summary>
Public Class TKALSTOKGRP
    Public Property STOKKALITEID() As Integer = 0
    Public Property STOKKALITESART() As String = ""
    Public Property STOKKALITEGRUBU() As Integer = 0
End Class
