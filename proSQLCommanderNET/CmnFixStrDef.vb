' Stores a string and returns it at an exact width, padded with spaces or cut off to fit.
Option Strict On
Option Explicit On
Public Class CmnFixStrDef
    Private fv_intLength As Integer
    Private fv_strValue As String

    Public Sub New(ByVal in_intLength As Integer)
        Me.Length = in_intLength
    End Sub
    Public Overridable Property Length() As Integer
        Get
            Length = fv_intLength
        End Get
        Set(ByVal Value As Integer)
            ' Negative widths are stored as zero, so Value then returns an empty string.
            If Value < 0 Then Value = 0
            fv_intLength = Value
        End Set
    End Property
    Public Overridable Property Value() As String
        Get
            ' With length 5, "ab" gives "ab   " and "abcdefg" gives "abcde".
            Value = Left(fv_strValue & Space(fv_intLength), fv_intLength)
        End Get
        Set(ByVal Value As String)
            fv_strValue = Value
        End Set
    End Property
End Class
