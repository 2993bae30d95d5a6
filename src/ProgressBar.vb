' Shows up to two independent progress windows, slots 1 and 2, kept in shared fields so
' long-running code can report progress without holding a form reference. NewProgressBar_n stores
' the starting values and starts a timer. When the timer ticks, CreateProgressBar builds the form
' from whatever is stored at that moment. Until then, UpdateProgressBar_n and IncProgressBar_n
' only change the stored values; afterwards they change the form's controls directly. The start,
' update, increment and close calls pump messages with Application.DoEvents, which lets Abort
' clicks and window closing set the shared bAbort flag that the working code checks.
Option Explicit On
Option Strict On
Option Infer On

Imports System.Drawing

Public Class ProgressBar

    ' Property variables for PB's 1 & 2
    Private Shared pbStyle_1 As ProgressBarStyle
    Private Shared nPBMax_1 As Long = 0 ' Max.value of the 1'st PB
    Private Shared nPBValue_1 As Long = 0
    Private Shared sPBInform_1 As String = ""
    Private Shared sPBOwner_1 As String = ""
    ''' <summary>
    ''' Nothing until the timer has created the form, and again once it is closed; the slot methods
    ''' test it to choose between changing the form and changing the stored values.
    ''' </summary>
    Private Shared frmProgressBar_1 As ProgressBar = Nothing
    Private Shared pbStyle_2 As ProgressBarStyle
    Private Shared nPBMax_2 As Long = 0 ' Max.value of the 2'nd PB
    Private Shared nPBValue_2 As Long = 0
    Private Shared sPBInform_2 As String = ""
    Private Shared sPBOwner_2 As String = ""
    Private Shared frmProgressBar_2 As ProgressBar = Nothing
    ' Timers to show PB after a delay
    Private Shared tmrPB_1 As New System.Windows.Forms.Timer
    Private Shared tmrPB_2 As New System.Windows.Forms.Timer
    Private Shared listPB As New List(Of ProgressBar)

    Public Shared Function IsProgressBarOpen_1() As Boolean
        Return (Not (frmProgressBar_1 Is Nothing) OrElse tmrPB_1.Enabled)
    End Function
    Public Shared Function IsProgressBarOpen_2() As Boolean
        Return (Not (frmProgressBar_2 Is Nothing) OrElse tmrPB_2.Enabled)
    End Function
    Public Shared Sub NewProgressBar_1(ByVal nMax As Long, ByVal sInform As String, ByVal sOwner As String)
        NewProgressBar_1(nMax, sInform, sOwner, ProgressBarStyle.Continuous, True)
    End Sub
    Public Shared Sub NewProgressBar_1(ByVal nMax As Long, ByVal sInform As String, ByVal sOwner As String,
                                   ByVal pbStyle As ProgressBarStyle, ByVal bDelay As Boolean)

        ' A second start while a bar is shown or pending is ignored, and the first bar keeps its
        ' maximum, value and text.
        If IsProgressBarOpen_1() Then Return
        ' Store initial property values
        nPBMax_1 = nMax
        nPBValue_1 = 0
        sPBInform_1 = sInform
        sPBOwner_1 = sOwner
        pbStyle_1 = pbStyle
        ' Start new PB
        AddHandler tmrPB_1.Tick, AddressOf CreateProgressBar
        ' With the delay, a task that calls CloseProgressBar_1 within half a second disables the
        ' timer first, so no window ever appears.
        If bDelay Then tmrPB_1.Interval = 500 Else tmrPB_1.Interval = 1
        tmrPB_1.Start()
        ' The abort flag is cleared after this, so an abort left over from an earlier bar does not
        ' end the new task at once.
        Application.DoEvents()
        ' Clear abort flag
        bAbort = False
    End Sub
    Public Shared Sub NewProgressBar_2(ByVal nMax As Long, ByVal sInform As String, ByVal sOwner As String)
        NewProgressBar_2(nMax, sInform, sOwner, ProgressBarStyle.Continuous, True)
    End Sub
    Public Shared Sub NewProgressBar_2(ByVal nMax As Long, ByVal sInform As String, ByVal sOwner As String,
                                   ByVal pbStyle As ProgressBarStyle, ByVal bDelay As Boolean)

        If IsProgressBarOpen_2() Then Return

        ' Store initial property values
        nPBMax_2 = nMax
        nPBValue_2 = 0
        sPBInform_2 = sInform
        sPBOwner_2 = sOwner
        pbStyle_2 = pbStyle
        ' Start new PB
        AddHandler tmrPB_2.Tick, AddressOf CreateProgressBar
        If bDelay Then tmrPB_2.Interval = 500 Else tmrPB_2.Interval = 1
        tmrPB_2.Start()
        Application.DoEvents()
        ' Clear abort flag
        bAbort = False
    End Sub
    ''' <summary>
    ''' A value of -1 for nMax or nValue, or an empty sInform, means "keep the current one". With
    ''' the form shown, ModifyPB also ignores any negative number, so UpdateProgressBar_1(-1, 40,
    ''' "") moves only the bar.
    ''' </summary>
    Public Shared Sub UpdateProgressBar_1(ByVal nMax As Long, ByVal nValue As Long, ByVal sInform As String)
        If Not (frmProgressBar_1 Is Nothing) Then
            ' Pb is present, update
            frmProgressBar_1.btnAbort.Focus()
            ModifyPB(frmProgressBar_1, nMax, nValue, sInform)
        Else
            ' PB not yet present; store passed data
            If nMax <> -1 Then nPBMax_1 = nMax
            ' Stored values are not checked against nPBMax_1 here; OpenPB clamps them when the
            ' form is built.
            If nValue <> -1 Then nPBValue_1 = nValue
            If sInform <> "" Then sPBInform_1 = sInform
        End If
        ' Check for abort flag
        Application.DoEvents()
    End Sub
    Public Shared Sub UpdateProgressBar_2(ByVal nMax As Long, ByVal nValue As Long, ByVal sInform As String)
        If Not (frmProgressBar_2 Is Nothing) Then
            ' Pb is present, update
            frmProgressBar_2.btnAbort.Focus()
            ModifyPB(frmProgressBar_2, nMax, nValue, sInform)
        Else
            ' PB not yet present; store passed data
            If nMax <> -1 Then nPBMax_2 = nMax
            If nValue <> -1 Then nPBValue_2 = nValue
            If sInform <> "" Then sPBInform_2 = sInform
        End If
        ' Check for abort flag
        Application.DoEvents()
    End Sub
    Public Shared Sub IncProgressBar_1(ByVal nInc As Integer)
        ' Zero and negative increments are ignored, so this call never moves the bar backwards.
        If nInc > 0 Then
            If Not (frmProgressBar_1 Is Nothing) Then
                ' Pb is present, update
                frmProgressBar_1.btnAbort.Focus()
                IncrementPB(frmProgressBar_1, nInc)
            Else
                ' PB not yet present; store passed data
                nPBValue_1 += nInc
            End If
        End If
        ' Check for abort flag
        Application.DoEvents()

    End Sub

    Public Shared Sub IncProgressBar_2(ByVal nInc As Integer)
        If nInc > 0 Then
            If Not (frmProgressBar_2 Is Nothing) Then
                ' Pb is present, update
                frmProgressBar_2.btnAbort.Focus()
                IncrementPB(frmProgressBar_2, nInc)
            Else
                ' PB not yet present; store passed data
                nPBValue_2 += nInc
            End If
        End If
        ' Check for abort flag
        Application.DoEvents()
    End Sub


    Public Shared Sub CloseProgressBar_1()
        If Not (frmProgressBar_1 Is Nothing) Then
            Dim pb As ProgressBar = frmProgressBar_1
            frmProgressBar_1 = Nothing
            pb.Close()
        End If
        If Not (tmrPB_1 Is Nothing) Then
            ' Disabling the timer also stops a pending bar from opening later and makes
            ' IsProgressBarOpen_1 return False.
            tmrPB_1.Enabled = False
        End If
        Application.DoEvents()
    End Sub
    Public Shared Sub CloseProgressBar_2()
        If Not (frmProgressBar_2 Is Nothing) Then
            Dim pb As ProgressBar = frmProgressBar_2
            frmProgressBar_2 = Nothing
            pb.Close()
        End If
        If Not (tmrPB_2 Is Nothing) Then
            tmrPB_2.Enabled = False
        End If
        Application.DoEvents()
    End Sub
    Public Shared Sub CloseProgressBars()
        CloseProgressBar_1()
        CloseProgressBar_2()
    End Sub

    Private Sub ProgressBar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        CenterInform(Me)
    End Sub
    Private Sub Form_Closing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' CloseProgressBar_1 and _2 let go of their form before closing it, so a form still held
        ' by its slot is being closed by the user: the slot is freed and the work aborted, as with
        ' the Abort button.
        If sender Is frmProgressBar_1 Then
            frmProgressBar_1 = Nothing
            bAbort = True
        ElseIf sender Is frmProgressBar_2 Then
            frmProgressBar_2 = Nothing
            bAbort = True
        End If
    End Sub
    ''' <summary>
    ''' Runs on the first tick of either timer. Removing the handler stops later ticks from building
    ''' another form, and the sender decides which slot is filled.
    ''' </summary>
    Private Shared Sub CreateProgressBar(ByVal sender As Object, ByVal e As EventArgs)
        Dim tmr As Windows.Forms.Timer = DirectCast(sender, Windows.Forms.Timer)
        RemoveHandler tmr.Tick, AddressOf CreateProgressBar
        tmr.Interval = 100
        tmr.Start()
        ' Open PB form with the stored property values
        If sender Is tmrPB_1 Then
            If frmProgressBar_1 Is Nothing Then
                frmProgressBar_1 = New ProgressBar
                OpenPB(frmProgressBar_1, nPBMax_1, nPBValue_1, sPBInform_1, sPBOwner_1, pbStyle_1)
            End If
        ElseIf (sender Is tmrPB_2) Then
            If frmProgressBar_2 Is Nothing Then
                frmProgressBar_2 = New ProgressBar
                OpenPB(frmProgressBar_2, nPBMax_2, nPBValue_2, sPBInform_2, sPBOwner_2, pbStyle_2)
            End If
        End If
        tmr.Stop()
    End Sub
    ''' <summary>
    ''' For Marquee style only the animation speed is set. Otherwise a negative nMax becomes 50, one
    ''' above Integer.MaxValue is cut to it, and the value is clamped to the maximum, while a
    ''' negative value leaves the bar at zero. For example, nMax = -1 and nValue = 60 give Maximum
    ''' 50 and Value 50.
    ''' </summary>
    Private Shared Sub OpenPB(ByRef pb As ProgressBar, ByVal nMax As Long, ByVal nValue As Long,
                              ByVal sInform As String, ByVal sOwner As String, ByVal pbStyle As ProgressBarStyle)
        pb.Text = "FSX-PV5 Compare"
        pb.Top = 100
        pb.Left = 100
        pb.lblInform.Text = sInform
        pb.pbPB.Style = pbStyle
        If pb.pbPB.Style = ProgressBarStyle.Marquee Then
            pb.pbPB.MarqueeAnimationSpeed = 100
        Else
            If nMax >= 0 Then
                If nMax > Integer.MaxValue Then
                    nMax = Integer.MaxValue
                End If
            Else
                nMax = 50
            End If
            pb.pbPB.Maximum = CInt(nMax)
            pb.pbPB.Minimum = 0
            If nValue > pb.pbPB.Maximum Then
                pb.pbPB.Value = pb.pbPB.Maximum
            ElseIf nValue >= 0 Then
                pb.pbPB.Value = CInt(nValue)
            End If
        End If
        pb.Show()
        pb.BringToFront()
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' A negative nMax keeps the current maximum. nValue is then compared with the maximum as it
    ''' stands after that step, so a value of 120 against a new maximum of 100 shows 100.
    ''' </summary>
    Private Shared Sub ModifyPB(ByVal pb As ProgressBar, ByVal nMax As Long, ByVal nValue As Long, ByVal sInform As String)
        If pb.pbPB.Style <> ProgressBarStyle.Marquee Then
            If nMax >= 0 Then
                If nMax > Integer.MaxValue Then
                    nMax = Integer.MaxValue
                End If
                pb.pbPB.Maximum = CInt(nMax)
            End If
            If nValue > pb.pbPB.Maximum Then
                pb.pbPB.Value = pb.pbPB.Maximum
            ElseIf nValue >= 0 Then
                pb.pbPB.Value = CInt(nValue)
            End If
        End If
        If sInform <> "" Then
            pb.lblInform.Text = sInform
            ' Centring uses the label's current width, so it is redone after each text change.
            CenterInform(pb)
        End If
    End Sub
    Private Shared Sub IncrementPB(ByVal pb As ProgressBar, ByVal nInc As Integer)
        ' Don't exceed the upper bound
        If pb.pbPB.Value + nInc <= pb.pbPB.Maximum Then
            pb.pbPB.Value += nInc
        Else
            pb.pbPB.Value = pb.pbPB.Maximum
        End If
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Chooses the slot by sender: anything other than tmrPB_1 is treated as slot 2, and a slot
    ''' with no form is left alone.
    ''' </summary>
    Private Sub AutoIncrementPB(ByVal sender As Object, ByVal e As EventArgs)
        Dim pb As ProgressBar
        If sender Is tmrPB_1 Then
            pb = frmProgressBar_1
        Else
            pb = frmProgressBar_2
        End If
        If Not pb Is Nothing Then
            IncrementPB(pb, 1)
        End If
        Application.DoEvents()
    End Sub
    Private Shared Sub CenterInform(ByVal pb As ProgressBar)
        ' Centre text in form
        Dim pt As Point = pb.lblInform.Location
        Dim nWidth As Integer = pb.lblInform.Size.Width
        ' Integer division centres the label on the form's outer width: a form 400 wide and a
        ' label 150 wide put the label at X = 125, and the vertical position is kept.
        pt.X = (pb.Size.Width - nWidth) \ 2
        pb.lblInform.Location = pt
    End Sub

    Private Sub btnAbort_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAbort.Click
        ' The button's parent form tells which slot it belongs to; any form other than slot 1's
        ' closes slot 2.
        If CType(sender, Windows.Forms.Button).Parent Is frmProgressBar_1 Then
            CloseProgressBar_1()
        Else
            CloseProgressBar_2()
        End If
        ' Set here because CloseProgressBar_n empties the slot before closing, so Form_Closing
        ' does not set the flag on this path.
        bAbort = True
    End Sub

End Class
