' Converts a date typed into the year, month and day combo boxes between the old calendar (旧暦) and
' the Western calendar. Loading fills the combo boxes. The Calc button joins their text into a
' "Y/M/D" string and passes it to Seireki or Kyureki, chosen by the radio button. Results and
' input errors are shown in message boxes. Every handler traps errors and jumps to a label instead
' of raising them. Test sends a range of Julian days through both converters and reports any day
' that does not come back unchanged.
Imports System
Imports System.Drawing
Imports System.Windows.Forms


Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化処理を追加。
    End Sub

#End Region

    Private Sub Form1_Load(ByVal sender As System.Object, _
                           ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        InitForm()

    End Sub

    Private Sub InitForm()

        ' Any error while setting up jumps to L1, which resumes at L0 and exits, so the rest of
        ' the setup is skipped without any message.
        On Error GoTo L1

        Dim ii As Integer

        '初回起動時の処理
        optSeireki.Checked = True

        'ラベルのリンクを設定
        lnkUrl.LinkArea = New System.Windows.Forms.LinkArea(0, 11)
        lnkUrl.Links(0).LinkData = "http://kyureki-blog.example/"

        ''年度コンボボックス値設定
        cmbYear.Items.Clear()
        For ii = 1900 To 2249
            cmbYear.Items.Add(ii)
        Next

        '月コンボボックス値設定
        cmbMonth.Items.Clear()
        For ii = 1 To 12
            cmbMonth.Items.Add(ii)
        Next

        ''日コンボボックス値設定
        cmbDay.Items.Clear()
        For ii = 1 To 31
            cmbDay.Items.Add(ii)
        Next

L0:
        Exit Sub
L1:
        Resume L0

    End Sub

    Private Sub optSeireki_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optSeireki.CheckedChanged

        On Error Resume Next

        ' The leap-month option is only used when converting from the old calendar, so it is
        ' disabled in the other mode.
        If optSeireki.Checked Then
            chkUru.Enabled = True
        Else
            chkUru.Enabled = False
        End If

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        On Error Resume Next

        Me.Close()

    End Sub

    Private Sub btnCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalc.Click

        On Error GoTo L1

        Dim strDate As String
        Dim strIn As String
        Dim strOut As String

        If cmbYear.Text = "" Then
            cmbYear.Focus()
            MsgBox("年を入力して下さい。", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, Me.Text)
            GoTo L0
        End If

        If cmbMonth.Text = "" Then
            cmbMonth.Focus()
            MsgBox("月を入力して下さい。", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, Me.Text)
            GoTo L0
        End If

        If cmbDay.Text = "" Then
            cmbDay.Focus()
            MsgBox("日を入力して下さい。", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, Me.Text)
            GoTo L0
        End If

        ' The parts are not zero-padded, so year 2000, month 1, day 5 gives "2000/1/5".
        strIn = cmbYear.Text & "/" & cmbMonth.Text & "/" & cmbDay.Text

        ' The form is disabled during the conversion. L0 always re-enables it and resets the
        ' cursor, including after an error trapped at L1.
        Me.Enabled = False
        Me.Cursor = Cursors.WaitCursor

        'ラジオボタンの選択状態により計算方法が異なる
        If optSeireki.Checked Then

            '旧暦⇒西暦変換

            If chkUru.Checked Then
                ' Marks the month as a leap month, for example "2000/4/1(閏)".
                strIn = strIn & "(閏)"
            End If

            If Seireki(strIn, strOut) = False Then

                ' The form is enabled again before the message box appears; L0 still resets the
                ' cursor afterwards.
                Me.Enabled = True

                cmbYear.Focus()
                MsgBox("入力した日付が正しくありません。", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, Me.Text)
                GoTo L0
            End If

            strDate = "旧暦[" & strIn & "]は、西暦[" & strOut & "]です。"

            MsgBox(strDate, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, Me.Text)

        Else

            '西暦⇒旧暦変換

            If IsDate(strIn) = False Then

                Me.Enabled = True

                cmbYear.Focus()
                MsgBox("入力した日付が正しくありません。", MsgBoxStyle.OKOnly + MsgBoxStyle.Information, Me.Text)
                GoTo L0
            End If

            If Kyureki(strIn, strOut) = False Then

                Me.Enabled = True

                cmbYear.Focus()
                MsgBox("旧暦に変換できませんでした。", MsgBoxStyle.OKOnly + MsgBoxStyle.Exclamation, Me.Text)
                GoTo L0
            End If

            strDate = "西暦[" & strIn & "]は、旧暦[" & strOut & "]です。"

            MsgBox(strDate, MsgBoxStyle.OKOnly + MsgBoxStyle.Information, Me.Text)

        End If

L0:
        Me.Enabled = True
        Me.Cursor = Cursors.Default
        Exit Sub

L1:
        Resume L0

    End Sub

    Private Function Test() As Boolean

        On Error GoTo L1

        Dim strKyureki As String
        Dim strSeireki As String

        ' The bounds run 0 to 5, giving GetJD2YMDT six slots; only the first three (year, month,
        ' day) are read here.
        Dim lngJD(5) As Long    'HHS = 5
        Dim lngStartJD As Long
        Dim lngEndJD As Long
        Dim i As Long
        Dim strDate As String

        Test = False

        '1900年1月1日から2249年12月31日
        lngStartJD = 2415020
        lngEndJD = 2542854

        For i = lngStartJD To lngEndJD

            ' The first conversion failure stops the test and leaves it returning False.
            If GetJD2YMDT(i, lngJD) = False Then
                Exit Function
            End If

            ' The date is built zero-padded ("yyyy/MM/dd"), and the text returned by Seireki is
            ' compared against it exactly.
            strDate = Format(lngJD(0), "0000")
            strDate = strDate & "/" & Format(lngJD(1), "00")
            strDate = strDate & "/" & Format(lngJD(2), "00")

            If Kyureki(strDate, strKyureki) = False Then
                Exit Function
            End If

            If Seireki(strKyureki, strSeireki) = False Then
                Exit Function
            End If

            ' A mismatch is only reported, and the loop goes on to the next day.
            If strDate <> strSeireki Then
                MsgBox("NG:" & strDate & " " & strKyureki)
            End If

        Next

        Test = True

L0:
        Exit Function
L1:
        Resume L0

    End Function

    Private Sub lnkUrl_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkUrl.LinkClicked

        On Error Resume Next

        ' With Resume Next active, a failing Process.Start leaves Err.Number set instead of
        ' throwing, and the fallback below checks that value.
        lnkUrl.Links(lnkUrl.Links.IndexOf(e.Link)).Visited = True
        Dim linkUrl As String = CStr(e.Link.LinkData)

        System.Diagnostics.Process.Start(linkUrl)
        ' Mono 6.8 finds xdg-open for an address but never runs it: then call it by name.
        If Err.Number <> 0 Then System.Diagnostics.Process.Start("xdg-open", linkUrl)

    End Sub
End Class
