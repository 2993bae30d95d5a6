' Holds airport records parsed from pipe-delimited text lines and writes them back in the same
' layout. The comparer orders airports by ICAO code with an ordinal, case-insensitive comparison,
' so airport lists can be sorted and searched by code.
Option Explicit On
Option Strict On
Option Infer On

Imports System.IO
Imports System.Data.OleDb
Imports System.Windows.Forms

Class Compare_AirportICAO
    Implements IComparer(Of Airport)
    Friend Function Compare(ByVal x As Airport, ByVal y As Airport) As Integer Implements IComparer(Of Airport).Compare
        ' Ordinal and case-insensitive, so "eddf" and "EDDF" compare equal and the order does not
        ' depend on the current culture.
        Return String.Compare(x.ICAO, y.ICAO, StringComparison.OrdinalIgnoreCase)
    End Function
End Class

Class Airport
    ' AIRPORT|Country|Region|City|Name|Lat|Lon|Elev|ICAO
    Friend Country As String
    Friend Region As String
    Friend City As String
    Friend Name As String
    Friend Lat As Double
    Friend Lon As Double
    Friend Elev As Single
    Friend ICAO As String
    Friend File As String
    Friend Line As Integer

    Friend Sub New(ByVal icao_ As String)
        ICAO = icao_
    End Sub
    Friend Sub New(ByRef list As List(Of String), ByVal i As Integer)
        Dim aStr() As String = Split(list(i), "|")
        ' With fewer than eight fields the record keeps its defaults, so ICAO stays Nothing and
        ' Line stays 0.
        If aStr.Count < 8 Then Return
        Country = aStr(0)
        Region = aStr(1)
        City = aStr(2)
        Name = aStr(3)
        Double.TryParse(aStr(4), Lat)
        Double.TryParse(aStr(5), Lon)
        ' Drops the last character, the unit suffix that ToString writes as "M", so "350M" parses
        ' to 350.
        Single.TryParse(aStr(6).Substring(0, aStr(6).Length - 1), Elev)
        ICAO = aStr(7)
        Line = i
    End Sub
    Public Overrides Function ToString() As String
        ' Empty or Nothing text fields are changed to "-" on the object itself, not only in the
        ' returned text.
        If Country = "" Then Country = "-"
        If Region = "" Then Region = "-"
        If City = "" Then City = "-"
        If Name = "" Then Name = "-"
        Return Country & "|" & Region & "|" & City & "|" & Name & "|" & Lat.ToString & "|" & Lon.ToString & "|" & Elev.ToString & "M|" & ICAO
    End Function

End Class
