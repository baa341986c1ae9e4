' Extracts frames from the first video stream of a chosen file and saves a selected subset as
' numbered BMP files. The source file, destination folder and trackbar mode are remembered in
' My.Settings. SetMode turns the mode into FrameSkip and FrameOffset, and CheckFilesAndPaths
' decides whether Go is enabled. cmdGo_Click reads packets, decodes those of the video stream and
' saves each frame that passes the skip test. It pumps UI events after each packet so cmdAbort can
' stop the run, while Lock blocks typing into the base name.
Imports Multimedia.FFmpeg

Public Class frmMain
    ''' <summary>
    ''' Stays False until frmMain_Load finishes, so setting the trackbar during load does not write
    ''' the setting back.
    ''' </summary>
    Public LoadRun As Boolean = False
    ''' <summary>
    ''' FrameSkip and FrameOffset are set only by SetMode; FrameSkip is at least 1 in every case, so
    ''' the Mod in cmdGo_Click never divides by zero.
    ''' </summary>
    Public FrameSkip As Integer = 1
    Public FrameOffset As Integer = 0
    ''' <summary>
    ''' Set by cmdAbort_Click and checked once per packet; it is reset at the start of each run.
    ''' </summary>
    Public AbortFlag As Boolean = False
    ''' <summary>
    ''' True only while cmdGo_Click runs, and txtBaseName_KeyPress reads it.
    ''' </summary>
    Public Lock As Boolean = False

    ''' <summary>
    ''' Runs the whole extraction on the UI thread, with the Go and Abort buttons swapped for the
    ''' duration.
    ''' </summary>
    Public Sub cmdGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGo.Click
        cmdGo.Visible = False
        cmdAbort.Visible = True
        AbortFlag = False
        Lock = True
        Dim Codec As AvCodec
        Dim VidFile As AvFormatContext = Nothing
        Dim CountFrame As Integer
        Dim CountOut As Integer
        Dim VidFrame As AvPacket
        Dim VidStream As AvStream
        Dim VideoStream As AvStream = Nothing
        VidStream = Nothing
        Dim DecVidFrame As AvFrame
        Dim NewBit As Bitmap

        Try
            VidFile = AvFormatContext.Open(labSource.Text)
            For Each VidStream In VidFile.GetStreams()
                If VidStream.CodecContext.Type = CodecType.CODEC_TYPE_VIDEO Then
                    VideoStream = VidStream
                    Exit For
                End If
            Next
            ' The source must contain a video stream. Otherwise VideoStream is still Nothing here.
            If VideoStream Is Nothing Then Throw New System.IO.InvalidDataException("The source has no video stream.")
            Codec = VideoStream.CodecContext.GetDecoder
            Codec.Open()
            VidFrame = Nothing
            ' Reading starts here, and the loop below ends when ReadFrame returns Nothing.
            VidFrame = VidFile.ReadFrame(Nothing)
            CountFrame = 0
            CountOut = 0
            Do Until VidFrame Is Nothing
                ' Packets from other streams are only disposed and skipped.
                If VidFrame.StreamIndex = VideoStream.Index Then
                    DecVidFrame = Nothing
                    ' CountFrame advances only when this returns a frame, so it counts decoded
                    ' frames, not packets.
                    DecVidFrame = Codec.DecodeVideo(VidFrame)
                    If Not DecVidFrame Is Nothing Then
                        ' For example, with FrameSkip 4 and FrameOffset 2, the test passes at
                        ' CountFrame 2, 6, 10 and so on. With FrameSkip 1 every frame passes.
                        If (CountFrame + FrameOffset) Mod FrameSkip = 0 Then
                            NewBit = DecVidFrame.ConvertToBitmap
                            labProg.Text = "Saving Frame" & vbCrLf & CountOut.ToString & "/" & CountFrame.ToString
                            ' Output numbering uses CountOut, so saved files run 0, 1, 2 and so on
                            ' with no gaps, whichever frames are picked.
                            NewBit.Save(TrailingSlash(labDest.Text) & txtBaseName.Text & NumToStringWLZ(CountOut, 6) & ".bmp", System.Drawing.Imaging.ImageFormat.Bmp)
                            NewBit.Dispose()
                            NewBit = Nothing
                            CountOut += 1
                        End If
                        CountFrame += 1
                    End If
                    If Not DecVidFrame Is Nothing Then
                        DecVidFrame.Dispose()
                        DecVidFrame = Nothing
                    End If
                End If
                VidFrame.Dispose()
                VidFrame = VidFile.ReadFrame(Nothing)
                ' Lets the Abort click and label updates be processed; without it AbortFlag could
                ' not change mid-run.
                Application.DoEvents()
                If AbortFlag Then
                    Exit Do
                End If
            Loop
        Catch ex As Exception
            ' A failed run (no video stream, a frame that can't be saved) is reported, and the
            ' clean-up below still runs.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
        ' After a normal end VidFrame is Nothing, and the Catch absorbs the failed Dispose. After
        ' an abort or a failure it holds the packet read last.
        Try
            ' Each release has its own Try, so one that fails or meets Nothing does not stop the
            ' ones after it.
            VidFrame.Dispose()
        Catch
        End Try
        Try
            NewBit.Dispose()
        Catch
        End Try
        Try
            DecVidFrame.Dispose()
        Catch
        End Try
        Try
            Codec.Close()
        Catch
        End Try
        Try
            Codec.Dispose()
        Catch
        End Try
        Try
            VideoStream.Dispose()
        Catch
        End Try
        Try
            VidStream.Dispose()
        Catch
        End Try
        Try
            VidFile.Dispose()
        Catch
        End Try
        ' Restores the idle state whether the run finished, was aborted or failed.
        cmdGo.Visible = True
        cmdAbort.Visible = False
        Lock = False
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Assigning Value raises tbMode_ValueChanged, which calls SetMode; LoadRun is still False
        ' then, so nothing is saved.
        tbMode.Value = My.Settings.Mode
        SetMode()
        txtBaseName.Text = "Frame"
        cmdGo.Enabled = CheckFilesAndPaths()
        ' From here on, mode changes are persisted.
        LoadRun = True
    End Sub

    Private Sub tbMode_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbMode.ValueChanged
        SetMode()
        If LoadRun = True Then
            ' The saved mode is restored at the next load.
            My.Settings.Mode = tbMode.Value
            My.Settings.Save()
        End If
    End Sub

    Private Sub cmdSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSource.Click
        ' The dialog reopens at the last chosen directory and file.
        ofdSource.InitialDirectory = My.Settings.SourcePath
        ofdSource.FileName = My.Settings.SourceFile
        ofdSource.Filter = "Video Object (*.vob)|*.vob|All Files (*.*)|*.*"
        If ofdSource.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        ' FileInfo splits the chosen path so the directory and name can be stored separately.
        Dim SFile As New System.IO.FileInfo(ofdSource.FileName)
        My.Settings.SourcePath = SFile.DirectoryName
        My.Settings.SourceFile = SFile.Name
        My.Settings.Save()
        labSource.Text = ofdSource.FileName
        cmdGo.Enabled = CheckFilesAndPaths()
    End Sub

    Private Sub cmdDest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDest.Click
        fbdDest.SelectedPath = My.Settings.DestPath
        If fbdDest.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        My.Settings.DestPath = fbdDest.SelectedPath
        My.Settings.Save()
        labDest.Text = fbdDest.SelectedPath
        cmdGo.Enabled = CheckFilesAndPaths()
    End Sub

    Private Sub SetMode()
        ' FrameOffset is FrameSkip divided by 2, rounded down, in every listed case. The first
        ' saved frame is therefore about halfway into the first group, at CountFrame 1 for mode 2
        ' and 8 for mode 8.
        Select Case tbMode.Value
            Case 1
                labMode.Text = "Mode x 2" & vbCrLf & "Every Frame"
                FrameSkip = 1
                FrameOffset = 0
            Case 2
                labMode.Text = "Mode x 4" & vbCrLf & "Every 2nd Frame"
                FrameSkip = 2
                FrameOffset = 1
            Case 3
                labMode.Text = "Mode x 6" & vbCrLf & "Every 3rd Frame"
                FrameSkip = 3
                FrameOffset = 1
            Case 4
                labMode.Text = "Mode x 8" & vbCrLf & "Every 4th Frame"
                FrameSkip = 4
                FrameOffset = 2
            Case 5
                labMode.Text = "Mode x 12" & vbCrLf & "Every 6th Frame"
                FrameSkip = 6
                FrameOffset = 3
            Case 6
                labMode.Text = "Mode x 16" & vbCrLf & "Every 8th Frame"
                FrameSkip = 8
                FrameOffset = 4
            Case 7
                labMode.Text = "Mode x 24" & vbCrLf & "Every 12th Frame"
                FrameSkip = 12
                FrameOffset = 6
            Case 8
                labMode.Text = "Mode x 32" & vbCrLf & "Every 16th Frame"
                FrameSkip = 16
                FrameOffset = 8
            Case 9
                labMode.Text = "Mode x 48" & vbCrLf & "Every 24th Frame"
                FrameSkip = 24
                FrameOffset = 12
            Case 10
                labMode.Text = "Mode x 64" & vbCrLf & "Every 32nd Frame"
                FrameSkip = 32
                FrameOffset = 16
            Case 11
                labMode.Text = "Mode x 96" & vbCrLf & "Every 48th Frame"
                FrameSkip = 48
                FrameOffset = 24
            Case 12
                labMode.Text = "Mode x 128" & vbCrLf & "Every 64th Frame"
                FrameSkip = 64
                FrameOffset = 32
            Case 13
                labMode.Text = "Mode x 256" & vbCrLf & "Every 128th Frame"
                FrameSkip = 128
                FrameOffset = 64
            ' An out-of-range mode falls back to saving every frame.
            Case Else
                labMode.Text = "Unknown Mode" & vbCrLf & "ERROR!"
                FrameSkip = 1
                FrameOffset = 0
        End Select
    End Sub

    ''' <summary>
    ''' True only when both paths are filled in, the source file exists and the destination folder
    ''' exists.
    ''' </summary>
    Private Function CheckFilesAndPaths() As Boolean
        If labSource.Text = "" Or labDest.Text = "" Then
            Return False
        End If
        Dim SFile As New System.IO.FileInfo(labSource.Text)
        If SFile.Exists = False Then
            Return False
        End If
        Dim SDir As New System.IO.DirectoryInfo(labDest.Text)
        If SDir.Exists = False Then
            Return False
        End If
        Return True
    End Function

    Private Sub cmdAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAbort.Click
        ' Takes effect only after the current packet, when the loop next checks the flag.
        AbortFlag = True
    End Sub

    Private Sub txtBaseName_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBaseName.KeyPress
        ' Marking the key handled discards typed characters while a run is active.
        If Lock = True Then
            e.Handled = True
        End If
    End Sub

End Class
