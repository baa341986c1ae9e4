' Stand-in for the FFmpeg wrapper library (namespace Multimedia.FFmpeg): only the members that
' VOB Frame Extractor calls. Debian's ffprobe lists the streams and packets, and Debian's ffmpeg
' decodes the video stream to raw 24-bit BGR frames on a pipe.

Public Enum CodecType
    CODEC_TYPE_UNKNOWN = -1
    CODEC_TYPE_VIDEO = 0
End Enum

Friend Module Tools
    Friend Function Start(ByVal program As String, ByVal args As String) As Process
        Dim info As New ProcessStartInfo(program, args)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Return Process.Start(info)
    End Function

    Friend Sub [End](ByVal proc As Process)
        If proc Is Nothing Then Return
        If Not proc.HasExited Then proc.Kill()
        proc.Dispose()
    End Sub
End Module

Public Class AvFormatContext
    Implements IDisposable
    Private ReadOnly Path As String
    Private ReadOnly Streams As New List(Of AvStream)
    Private Packets As Process

    Private Sub New(ByVal path As String)
        Me.Path = path
    End Sub

    ''' <summary>Lists the file's streams (index, type, width, height) with ffprobe.</summary>
    Public Shared Function Open(ByVal path As String) As AvFormatContext
        Dim ctx As New AvFormatContext(path)
        Using probe As Process = Start("ffprobe", "-v error -show_entries stream=index,codec_type,width,height -of csv=p=0 """ & path & """")
            For Each line As String In probe.StandardOutput.ReadToEnd().Split(ControlChars.Lf)
                Dim f() As String = line.Trim().Split(","c)
                If f(0) = "" Then Continue For
                Dim isVideo As Boolean = f.Length >= 4 AndAlso f(1) = "video"
                ctx.Streams.Add(New AvStream(path, CInt(f(0)), If(isVideo, CodecType.CODEC_TYPE_VIDEO, CodecType.CODEC_TYPE_UNKNOWN), If(isVideo, CInt(f(2)), 0), If(isVideo, CInt(f(3)), 0)))
            Next
            probe.WaitForExit()
        End Using
        Return ctx
    End Function

    Public Function GetStreams() As AvStream()
        Return Streams.ToArray()
    End Function

    ''' <summary>The next packet of the file, in file order, or Nothing after the last.</summary>
    Public Function ReadFrame(ByVal packet As AvPacket) As AvPacket
        If Packets Is Nothing Then Packets = Start("ffprobe", "-v error -show_entries packet=stream_index -of csv=p=0 """ & Path & """")
        Dim line As String
        Do
            line = Packets.StandardOutput.ReadLine()
            If line Is Nothing Then Return Nothing
            line = line.Trim()
        Loop While line = ""
        Return New AvPacket(CInt(line))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        [End](Packets)
        Packets = Nothing
    End Sub
End Class

Public Class AvStream
    Implements IDisposable
    Public ReadOnly Index As Integer
    Public ReadOnly CodecContext As AvCodecContext

    Friend Sub New(ByVal path As String, ByVal index As Integer, ByVal type As CodecType, ByVal width As Integer, ByVal height As Integer)
        Me.Index = index
        CodecContext = New AvCodecContext(path, index, type, width, height)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class AvCodecContext
    Public ReadOnly Type As CodecType
    Friend ReadOnly Path As String
    Friend ReadOnly Index, Width, Height As Integer

    Friend Sub New(ByVal path As String, ByVal index As Integer, ByVal type As CodecType, ByVal width As Integer, ByVal height As Integer)
        Me.Path = path : Me.Index = index : Me.Type = type : Me.Width = width : Me.Height = height
    End Sub

    Public Function GetDecoder() As AvCodec
        Return New AvCodec(Me)
    End Function
End Class

Public Class AvCodec
    Implements IDisposable
    Private ReadOnly Context As AvCodecContext
    Private Decoder As Process

    Friend Sub New(ByVal context As AvCodecContext)
        Me.Context = context
    End Sub

    ''' <summary>Starts ffmpeg decoding this one stream, a frame for each decoded picture.</summary>
    Public Sub Open()
        Decoder = Start("ffmpeg", "-v error -i """ & Context.Path & """ -map 0:" & Context.Index & " -fps_mode passthrough -f rawvideo -pix_fmt bgr24 -")
    End Sub

    ''' <summary>The next decoded frame, or Nothing when there is none.</summary>
    Public Function DecodeVideo(ByVal packet As AvPacket) As AvFrame
        Dim data(Context.Width * Context.Height * 3 - 1) As Byte
        Dim got As Integer = 0
        Do While got < data.Length
            Dim n As Integer = Decoder.StandardOutput.BaseStream.Read(data, got, data.Length - got)
            If n = 0 Then Return Nothing
            got += n
        Loop
        Return New AvFrame(Context.Width, Context.Height, data)
    End Function

    Public Sub Close()
        [End](Decoder)
        Decoder = Nothing
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
    End Sub
End Class

Public Class AvPacket
    Implements IDisposable
    Public ReadOnly StreamIndex As Integer

    Friend Sub New(ByVal streamIndex As Integer)
        Me.StreamIndex = streamIndex
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub
End Class

Public Class AvFrame
    Implements IDisposable
    Private ReadOnly Width, Height As Integer
    Private Data() As Byte

    Friend Sub New(ByVal width As Integer, ByVal height As Integer, ByVal data() As Byte)
        Me.Width = width : Me.Height = height : Me.Data = data
    End Sub

    ''' <summary>A Bitmap of the stream's size holding the frame's BGR bytes, row by row.</summary>
    Public Function ConvertToBitmap() As Bitmap
        Dim bmp As New Bitmap(Width, Height, Imaging.PixelFormat.Format24bppRgb)
        Dim bits As Imaging.BitmapData = bmp.LockBits(New Rectangle(0, 0, Width, Height), Imaging.ImageLockMode.WriteOnly, bmp.PixelFormat)
        For y As Integer = 0 To Height - 1
            Runtime.InteropServices.Marshal.Copy(Data, y * Width * 3, IntPtr.Add(bits.Scan0, y * bits.Stride), Width * 3)
        Next
        bmp.UnlockBits(bits)
        Return bmp
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Data = Nothing
    End Sub
End Class
