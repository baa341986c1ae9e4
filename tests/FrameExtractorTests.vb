<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class FrameExtractorTests
    Implements IDisposable
    Private ReadOnly Settings As VobFrameExtractor.My.MySettings = VobFrameExtractor.My.MySettings.Default
    Private ReadOnly Work As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Work, True)
    End Sub

    ' One second at 25 frames a second, video (stream 0) and AC-3 audio interleaved. Frame k is a
    ' flat grey of luma 16 + 8k, so each saved bitmap shows which frame it came from.
    Private Function MakeClip() As String
        Dim clip As String = Path.Combine(Work, "clip.vob")
        Using p As Process = Process.Start("ffmpeg", "-v error -y -f lavfi -i ""color=c=black:size=64x48:rate=25,geq=lum='16+8*N':cb=128:cr=128"" -f lavfi -i sine=sample_rate=48000 -t 1 -c:v mpeg2video -q:v 2 -c:a ac3 -f vob """ & clip & """")
            p.WaitForExit()
        End Using
        Return clip
    End Function

    ' Queues a click on the dialog's button (after typing text into its focused box) for when the
    ' dialog that the next click on frm opens is up.
    Private Sub AnswerDialog(ByVal frm As frmMain, ByVal button As String, Optional ByVal text As String = Nothing)
        frm.BeginInvoke(New MethodInvoker(
            Sub()
                Dim dlg As Form = Application.OpenForms.Cast(Of Form)().Last(Function(f) f IsNot frm AndAlso f.Visible)
                If text IsNot Nothing Then dlg.Controls.OfType(Of ComboBox)().First(Function(c) c.Focused).Text = text
                dlg.Controls.OfType(Of Button)().First(Function(b) b.Text = button).PerformClick()
            End Sub))
    End Sub

    <Fact>
    Public Sub Start_RestoresModeAndWaitsForPaths()
        Settings.Mode = 3
        Using frm As New frmMain()
            frm.Show()
            Assert.Equal(3, frm.tbMode.Value)
            Assert.Equal("Mode x 6" & vbCrLf & "Every 3rd Frame", frm.labMode.Text)
            Assert.Equal("Frame", frm.txtBaseName.Text)
            Assert.False(frm.cmdGo.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Mode_SetsSamplingAndIsShownAtNextStart()
        Using frm As New frmMain()
            frm.Show()
            frm.tbMode.Value = 4
            Assert.Equal("Mode x 8" & vbCrLf & "Every 4th Frame", frm.labMode.Text)
            Assert.Equal(4, frm.FrameSkip)
            Assert.Equal(2, frm.FrameOffset)
        End Using
        Settings.Reload()
        Using frm As New frmMain()
            frm.Show()
            Assert.Equal(4, frm.tbMode.Value)
            Assert.Equal(4, frm.FrameSkip)
        End Using
    End Sub

    <Fact>
    Public Sub PickSource_RemembersFileAndCancelChangesNothing()
        Dim clip As String = MakeClip()
        Settings.SourcePath = Work
        Using frm As New frmMain()
            frm.Show()
            AnswerDialog(frm, "Open", clip)
            frm.cmdSource.PerformClick()
            Assert.Equal(clip, frm.labSource.Text)
            Assert.Equal(Work, Settings.SourcePath)
            Assert.Equal("clip.vob", Settings.SourceFile)
            Assert.False(frm.cmdGo.Enabled)
            AnswerDialog(frm, "Cancel", Path.Combine(Work, "other.vob"))
            frm.cmdSource.PerformClick()
            Assert.Equal(clip, frm.labSource.Text)
            Assert.Equal("clip.vob", Settings.SourceFile)
        End Using
    End Sub

    <Fact>
    Public Sub PickDestination_EnablesGoWhenBothPathsExist()
        Dim clip As String = MakeClip()
        Dim dest As String = Directory.CreateDirectory(Path.Combine(Work, "out")).FullName
        Settings.DestPath = dest
        Settings.SourcePath = Work
        Using frm As New frmMain()
            frm.Show()
            AnswerDialog(frm, "OK")
            frm.cmdDest.PerformClick()
            Assert.Equal(dest, frm.labDest.Text)
            Assert.False(frm.cmdGo.Enabled)
            AnswerDialog(frm, "Open", clip)
            frm.cmdSource.PerformClick()
            Assert.True(frm.cmdGo.Enabled)
        End Using
        Settings.Reload()
        Assert.Equal(dest, Settings.DestPath)
    End Sub

    ' Presses GO! on a frmMain set to the slider position, the source (the clip by default) and
    ' the base name, with during queued for the run's DoEvents; GO! and typing must be back
    ' afterwards. Returns the destination folder.
    Private Function RunGo(ByVal mode As Integer, ByVal during As Action(Of frmMain), Optional ByVal source As String = Nothing, Optional ByVal baseName As String = "Frame") As String
        Dim dest As String = Directory.CreateDirectory(Path.Combine(Work, "out")).FullName
        Using frm As New frmMain()
            frm.Show()
            frm.tbMode.Value = mode
            frm.labSource.Text = If(source, MakeClip())
            frm.labDest.Text = dest
            frm.txtBaseName.Text = baseName
            frm.BeginInvoke(New MethodInvoker(Sub() during(frm)))
            frm.cmdGo_Click(frm.cmdGo, EventArgs.Empty)
            Assert.True(frm.cmdGo.Visible)
            Assert.False(frm.cmdAbort.Visible)
            Assert.False(frm.Lock)
        End Using
        Return dest
    End Function

    <Fact>
    Public Sub Go_SavesEveryNthFrameInsideTheFolder()
        Dim typed As New KeyPressEventArgs("x"c)
        Dim dest As String = RunGo(4, Sub(frm) GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm.txtBaseName, {typed}))
        Assert.True(typed.Handled)
        ' Skip 4, offset 2: frames 2, 6, 10, 14, 18 and 22 of the 25.
        Dim files As String() = Directory.GetFiles(Work, "*", SearchOption.AllDirectories).Where(Function(f) f.EndsWith(".bmp")).OrderBy(Function(f) f).ToArray()
        Assert.Equal(Enumerable.Range(0, 6).Select(Function(j) Path.Combine(dest, "Frame" & j.ToString("000000") & ".bmp")), files)
        For j As Integer = 0 To 5
            Using bmp As New Bitmap(files(j))
                Assert.Equal(New Size(64, 48), bmp.Size)
                Assert.InRange(bmp.GetPixel(32, 24).G, (4 * j + 2) * 8 * 255 \ 219 - 5, (4 * j + 2) * 8 * 255 \ 219 + 5)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub Abort_EndsTheRunEarly()
        Dim dest As String = RunGo(1, Sub(frm) frm.cmdAbort.PerformClick())
        Assert.InRange(Directory.GetFiles(dest).Length, 0, 24)
    End Sub

    ' A failed run is reported in a message box, and GO! comes back: a source with no video
    ' stream, and a base name that names a folder that isn't there.
    <Fact>
    Public Sub Go_ReportsAFailedRun()
        Dim audio As String = Path.Combine(Work, "audio.vob")
        Using p As Process = Process.Start("ffmpeg", "-v error -y -f lavfi -i sine=sample_rate=48000 -t 1 -c:a ac3 -f vob """ & audio & """")
            p.WaitForExit()
        End Using
        RunGo(1, Sub(frm) AnswerDialog(frm, "OK"), audio)
        RunGo(1, Sub(frm) AnswerDialog(frm, "OK"), baseName:="x/")
        Assert.Empty(Directory.GetFiles(Work, "*.bmp", SearchOption.AllDirectories))
    End Sub
End Class
