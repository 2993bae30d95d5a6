Option Explicit On
Option Strict On
Option Infer On

Imports System.IO

''' <summary>
''' Shared helpers that the forms call unqualified. A True bInform tells the user of a failure in a
''' message box; False fails quietly.
''' </summary>
Module Utilities

    ' Set by the progress window's Abort or title-bar close button, cleared by each NewProgressBar call
    Friend bAbort As Boolean = False

    Friend Function FileExists(ByVal sPath As String, ByVal bInform As Boolean) As Boolean
        If File.Exists(sPath) Then Return True
        If bInform Then MsgBox("File not found: " & sPath, MsgBoxStyle.Exclamation)
        Return False
    End Function

    ''' <summary>
    ''' Adds the file's lines to the list and returns how many were read, 0 if it can't be read.
    ''' </summary>
    Friend Function ReadTextFile_List(ByVal sPath As String, ByVal list As List(Of String), ByVal bInform As Boolean) As Integer
        Try
            Dim aLines() As String = File.ReadAllLines(sPath)
            list.AddRange(aLines)
            Return aLines.Length
        Catch ex As Exception
            ExMessage("Cannot read file", sPath, ex.Message, bInform)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Replaces the file with the list, one entry a line.
    ''' </summary>
    Friend Function WriteTextFile_List(ByVal sPath As String, ByVal list As List(Of String), ByVal bInform As Boolean) As Boolean
        Try
            File.WriteAllLines(sPath, list)
            Return True
        Catch ex As Exception
            ExMessage("Cannot write file", sPath, ex.Message, bInform)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shows each entry as a row, its vbTab-separated fields in the columns. The headers are added
    ''' only to a list view that has no columns. Columns fit their content unless a width is given.
    ''' </summary>
    Friend Sub LoadListView(ByVal lv As ListView, ByVal sHeaders() As String, ByVal list As List(Of String),
                            ByVal nWidths() As Integer, ByVal bAlignRight() As Boolean)
        lv.View = View.Details
        If lv.Columns.Count = 0 Then
            For Each sHeader As String In sHeaders
                lv.Columns.Add(sHeader)
            Next
        End If
        For Each s As String In list
            lv.Items.Add(New ListViewItem(Split(s, vbTab)))
        Next
        lv.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
        For i As Integer = 0 To lv.Columns.Count - 1
            If i < nWidths.Length Then lv.Columns(i).Width = nWidths(i)
            If i < bAlignRight.Length AndAlso bAlignRight(i) Then lv.Columns(i).TextAlign = HorizontalAlignment.Right
        Next
    End Sub

    ''' <summary>
    ''' Metres between two positions in degrees, on a flat earth: the longitude difference is scaled
    ''' by the cosine of the mean latitude. Coarse, but enough for near neighbours.
    ''' </summary>
    Friend Function CoarseDistance_Deg2M(ByVal lat1 As Double, ByVal lon1 As Double, ByVal lat2 As Double, ByVal lon2 As Double) As Double
        Const EARTH_RADIUS_M As Double = 6371000
        Dim dLat As Double = (lat2 - lat1) * Math.PI / 180
        Dim dLon As Double = (lon2 - lon1) * Math.PI / 180 * Math.Cos((lat1 + lat2) / 2 * Math.PI / 180)
        Return EARTH_RADIUS_M * Math.Sqrt(dLat * dLat + dLon * dLon)
    End Function

    ''' <summary>
    ''' Shows an exception's message, headed by the two strings where not empty.
    ''' </summary>
    Friend Sub ExMessage(ByVal sHead1 As String, ByVal sHead2 As String, ByVal sMessage As String, ByVal bInform As Boolean)
        If Not bInform Then Return
        If sHead2 <> "" Then sMessage = sHead2 & vbCrLf & sMessage
        If sHead1 <> "" Then sMessage = sHead1 & vbCrLf & sMessage
        MsgBox(sMessage, MsgBoxStyle.Exclamation)
    End Sub

End Module
