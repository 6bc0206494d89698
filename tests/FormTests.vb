Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

'Form1 as the program starts it (needs a display: run under xvfb-run).
Public Class FormTests

    ''' <summary>
    ''' Show makes the controls visible, which Button.PerformClick needs before it raises Click.
    ''' </summary>
    Private Shared Function ShowForm() As Form1
        Dim f As New Form1()
        f.Show()
        Return f
    End Function

    'Presses 計算 and returns the text of the message box it shows, closing the box.
    Private Shared Function PressCalc(f As Form1) As String
        ' PerformClick blocks while the modal message box runs its own message loop. A Windows
        ' Forms timer ticks on that loop, so it can find the box, read its private msgbox_text
        ' field by reflection and close it.
        Dim text As String = Nothing
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               ' The open-forms list is copied first because closing a form
                               ' changes it. Any form other than f is taken to be the box.
                               For Each box As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If box IsNot f Then
                                       text = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                                       box.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        f.btnCalc.PerformClick()
        ' The timer stops once the click returns, so it cannot affect later steps. text stays
        ' Nothing if no box appeared.
        t.Stop()
        Return text
    End Function

    Private Shared Sub Pick(f As Form1, y As Integer, m As Integer, d As Integer)
        f.cmbYear.SelectedItem = y
        f.cmbMonth.SelectedItem = m
        f.cmbDay.SelectedItem = d
    End Sub

    <Fact>
    Sub Start_OpensWindowWithFilledListsAndLunisolarInput()
        Using f = ShowForm()
            Assert.Equal("旧暦⇔西暦変換", f.Text)
            ' Years 1900 to 2249 make 350 entries. By default the input is lunisolar, so the leap
            ' box is enabled.
            Assert.Equal(350, f.cmbYear.Items.Count)
            Assert.Equal(1900, f.cmbYear.Items(0))
            Assert.Equal(2249, f.cmbYear.Items(349))
            Assert.Equal(12, f.cmbMonth.Items.Count)
            Assert.Equal(31, f.cmbDay.Items.Count)
            Assert.True(f.optSeireki.Checked)
            Assert.True(f.chkUru.Enabled)
        End Using
    End Sub

    <Fact>
    Sub Calc_LunisolarToGregorian()
        Using f = ShowForm()
            ' Leap month 2 of 2023 starts on 2023/03/22, while month 1 of 2023 has only 29 days,
            ' so its 30th is refused.
            Pick(f, 2023, 2, 1)
            f.chkUru.Checked = True
            Assert.Equal("旧暦[2023/2/1(閏)]は、西暦[2023/03/22]です。", PressCalc(f))
            Pick(f, 2023, 1, 30)
            f.chkUru.Checked = False
            Assert.Equal("入力した日付が正しくありません。", PressCalc(f))
        End Using
    End Sub

    <Fact>
    Sub Calc_GregorianToLunisolar()
        Using f = ShowForm()
            ' With Gregorian input, 2024/2/10 is the first day of the lunar year, and February 30
            ' cannot be read as a date.
            f.optKyureki.Checked = True
            Pick(f, 2024, 2, 10)
            Assert.Equal("西暦[2024/2/10]は、旧暦[2024/01/01]です。", PressCalc(f))
            Pick(f, 2023, 2, 30)
            Assert.Equal("入力した日付が正しくありません。", PressCalc(f))
        End Using
    End Sub

    <Fact>
    Sub Calc_AsksForAnEmptyList()
        Using f = ShowForm()
            ' With all lists empty, the year is asked for first, then the month with focus moved
            ' to the month list, then the day.
            Assert.Equal("年を入力して下さい。", PressCalc(f))
            f.cmbYear.SelectedItem = 2024
            Assert.Equal("月を入力して下さい。", PressCalc(f))
            Assert.Same(f.cmbMonth, f.ActiveControl)
            f.cmbMonth.SelectedItem = 1
            Assert.Equal("日を入力して下さい。", PressCalc(f))
        End Using
    End Sub

    <Fact>
    Sub Direction_SwitchesLeapBox()
        Using f = ShowForm()
            ' The leap box applies only to lunisolar input, so choosing Gregorian input disables
            ' it.
            f.optKyureki.Checked = True
            Assert.False(f.chkUru.Enabled)
            f.optSeireki.Checked = True
            Assert.True(f.chkUru.Enabled)
        End Using
    End Sub

    <Fact>
    Sub Link_OpensAddressThroughXdgOpen()
        ' A shell script named xdg-open in a fresh temp folder writes its first argument to the
        ' file "opened". Putting the folder first on PATH makes the form's link handler run this
        ' script.
        Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        Dim log = IO.Path.Combine(dir, "opened")
        Dim path = Environment.GetEnvironmentVariable("PATH")
        IO.Directory.CreateDirectory(dir)
        IO.File.WriteAllText(IO.Path.Combine(dir, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" > " & log & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & IO.Path.Combine(dir, "xdg-open")).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", dir & ":" & path)
        Try
            Using f = ShowForm()
                ' LinkClicked is raised through the protected OnLinkClicked with the label's first
                ' link, as a real click would do.
                GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).
                    Invoke(f.lnkUrl, {New LinkLabelLinkClickedEventArgs(f.lnkUrl.Links(0))})
            End Using
            ' The script runs in its own process, so the test waits up to 50 × 100 ms for the file
            ' to appear.
            For i = 1 To 50
                If IO.File.Exists(log) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            Assert.Equal("http://kyureki-blog.example/", IO.File.ReadAllText(log).Trim())
        Finally
            ' PATH is restored even when the assertion fails.
            Environment.SetEnvironmentVariable("PATH", path)
        End Try
    End Sub

    <Fact>
    Sub Close_ClosesWindow()
        Dim f = ShowForm()
        ' Pressing the close button closes the shown form, which disposes it.
        f.btnClose.PerformClick()
        Assert.True(f.IsDisposed)
    End Sub

End Class
