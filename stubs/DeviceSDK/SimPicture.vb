' Stand-in for the cameras' video stream and the player's decoder: the stand-in's own stream format
' (a 128-byte system header, then one 48-byte record per frame describing the scene: time, PTZ
' position, colour), the synthetic picture drawn from it, the recording file writer (header + frames,
' cut at the SDK's i64FileSize) and the painting into a program window.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text
Imports System.Threading

''' <summary>
''' System header of a stream or recording file.
''' </summary>
Friend Class SimStreamHeader
    Public Const Length As Integer = 128
    Private Shared ReadOnly Magic As Byte() = Encoding.ASCII.GetBytes("DSIMSTRM")

    Public DeviceName As String = ""
    Public Channel As Integer
    Public Width As Integer
    Public Height As Integer
    Public Fps As Integer = 10
    Public StartTicks As Long

    Public Function ToBytes() As Byte()
        Dim b(Length - 1) As Byte
        Using ms As New MemoryStream(b), w As New BinaryWriter(ms)
            w.Write(Magic)
            w.Write(CUShort(1))
            w.Write(CUShort(Length))
            w.Write(CUShort(Width))
            w.Write(CUShort(Height))
            w.Write(CUShort(Fps))
            w.Write(CUShort(Channel))
            w.Write(StartTicks)
            Dim nb As Byte() = Encoding.UTF8.GetBytes(DeviceName)
            w.Write(nb, 0, Math.Min(nb.Length, 63))
        End Using
        Return b
    End Function

    ''' <summary>
    ''' The header in b at offset, or Nothing when b holds none.
    ''' </summary>
    Public Shared Function Parse(b As Byte(), offset As Integer) As SimStreamHeader
        If b Is Nothing OrElse b.Length - offset < Length Then Return Nothing
        For i As Integer = 0 To Magic.Length - 1
            If b(offset + i) <> Magic(i) Then Return Nothing
        Next
        Dim h As New SimStreamHeader
        Using ms As New MemoryStream(b, offset, Length), r As New BinaryReader(ms)
            r.ReadBytes(8)
            r.ReadUInt16()
            r.ReadUInt16()
            h.Width = r.ReadUInt16()
            h.Height = r.ReadUInt16()
            h.Fps = Math.Max(1, CInt(r.ReadUInt16()))
            h.Channel = r.ReadUInt16()
            h.StartTicks = r.ReadInt64()
            Dim nb As Byte() = r.ReadBytes(64)
            Dim n As Integer = Array.IndexOf(nb, CByte(0))
            If n < 0 Then n = nb.Length
            h.DeviceName = Encoding.UTF8.GetString(nb, 0, n)
        End Using
        Return h
    End Function
End Class

''' <summary>
''' One frame: the scene the device saw at that moment.
''' </summary>
Friend Class SimFrame
    Public Const Length As Integer = 48
    Private Shared ReadOnly Magic As Byte() = Encoding.ASCII.GetBytes("SVF1")

    Public Number As Integer
    Public TimeMs As Integer
    Public ClockTicks As Long
    Public Position As PTZPosition
    Public Colour As Integer() = {6, 6, 6, 6}

    Public Function Copy() As SimFrame
        Dim f As SimFrame = DirectCast(MemberwiseClone(), SimFrame)
        f.Colour = DirectCast(Colour.Clone(), Integer())
        Return f
    End Function

    Public Function ToBytes() As Byte()
        Dim b(Length - 1) As Byte
        Using ms As New MemoryStream(b), w As New BinaryWriter(ms)
            w.Write(Magic)
            w.Write(Number)
            w.Write(TimeMs)
            w.Write(ClockTicks)
            w.Write(CSng(Position.Pan))
            w.Write(CSng(Position.Tilt))
            w.Write(CSng(Position.Zoom))
            w.Write(CSng(Position.Focus))
            w.Write(CSng(Position.Iris))
            For i As Integer = 0 To 3
                w.Write(CByte(Math.Max(0, Math.Min(255, Colour(i)))))
            Next
        End Using
        Return b
    End Function

    ''' <summary>
    ''' The frames in b from offset to count bytes; bytes that are not frame records are skipped.
    ''' </summary>
    Public Shared Function ParseAll(b As Byte(), offset As Integer, count As Integer) As List(Of SimFrame)
        Dim list As New List(Of SimFrame)
        Dim i As Integer = offset
        Dim last As Integer = offset + count
        While i + Length <= last
            If b(i) = Magic(0) AndAlso b(i + 1) = Magic(1) AndAlso b(i + 2) = Magic(2) AndAlso b(i + 3) = Magic(3) Then
                Dim f As New SimFrame
                f.Number = BitConverter.ToInt32(b, i + 4)
                f.TimeMs = BitConverter.ToInt32(b, i + 8)
                f.ClockTicks = BitConverter.ToInt64(b, i + 12)
                f.Position.Pan = BitConverter.ToSingle(b, i + 20)
                f.Position.Tilt = BitConverter.ToSingle(b, i + 24)
                f.Position.Zoom = BitConverter.ToSingle(b, i + 28)
                f.Position.Focus = BitConverter.ToSingle(b, i + 32)
                f.Position.Iris = BitConverter.ToSingle(b, i + 36)
                f.Colour = {b(i + 40), b(i + 41), b(i + 42), b(i + 43)}
                list.Add(f)
                i += Length
            Else
                i += 1
            End If
        End While
        Return list
    End Function
End Class

''' <summary>
''' Writes a recording: the header, then frames renumbered from 0 with times from the start of the
''' recording; stops growing before the file would pass the size limit (0 = no limit).
''' </summary>
Friend Class SimRecorder
    Private m_Stream As FileStream
    Private m_Limit As ULong
    Private m_Start As Long = -1
    Private m_Count As Integer
    Public ReadOnly FileName As String
    Public IsCut As Boolean

    Public Sub New(fileName As String, header As SimStreamHeader, limit As ULong)
        Me.FileName = fileName
        m_Limit = limit
        m_Stream = New FileStream(SimState.LocalPath(fileName), FileMode.Create, FileAccess.Write, FileShare.Read)
        Dim hb As Byte() = New SimStreamHeader With {.DeviceName = header.DeviceName, .Channel = header.Channel, .Width = header.Width,
                                                      .Height = header.Height, .Fps = header.Fps, .StartTicks = DateTime.Now.Ticks}.ToBytes()
        m_Stream.Write(hb, 0, hb.Length)
        m_Stream.Flush()
    End Sub

    Public Sub Write(frame As SimFrame)
        If m_Stream Is Nothing OrElse IsCut Then Return
        If m_Limit > 0 AndAlso CULng(m_Stream.Length + SimFrame.Length) > m_Limit Then
            IsCut = True
            m_Stream.Flush()
            Return
        End If
        Dim f As SimFrame = frame.Copy()
        If m_Start < 0 Then m_Start = frame.TimeMs
        f.Number = m_Count
        f.TimeMs = CInt(frame.TimeMs - m_Start)
        Dim b As Byte() = f.ToBytes()
        m_Stream.Write(b, 0, b.Length)
        m_Stream.Flush()
        m_Count += 1
    End Sub

    Public Sub Close()
        If m_Stream IsNot Nothing Then
            m_Stream.Dispose()
            m_Stream = Nothing
        End If
    End Sub
End Class

''' <summary>
''' Draws the synthetic picture of a frame and puts it into windows and picture files.
''' </summary>
Friend Module SimPicture

    ''' <summary>
    ''' Draws the scene: sky and ground split at a horizon set by the tilt, poles every 30 degrees that
    ''' pass by with the pan and spread with the zoom, a ball crossing with time, then the device
    ''' name, channel, device time and PTZ position.
    ''' </summary>
    Public Sub Draw(g As Graphics, w As Integer, h As Integer, hd As SimStreamHeader, f As SimFrame)
        If w <= 0 OrElse h <= 0 Then Return
        Dim p As PTZPosition = f.Position
        Dim fov As Double = 60 / Math.Max(1, p.Zoom)
        Dim pxPerDeg As Double = w / fov
        Dim horizon As Integer = CInt(h * 0.5 + (p.Tilt - 20) * pxPerDeg * 0.6)
        horizon = Math.Max(-h, Math.Min(2 * h, horizon))
        Dim light As Double = 0.6 + (p.Iris - 50) / 200
        Using sky As New SolidBrush(Adjust(Color.FromArgb(90, 150, 220), f.Colour, light)),
              ground As New SolidBrush(Adjust(Color.FromArgb(70, 130, 60), f.Colour, light)),
              pole As New SolidBrush(Adjust(Color.FromArgb(150, 90, 40), f.Colour, light)),
              ball As New SolidBrush(Adjust(Color.FromArgb(230, 60, 40), f.Colour, light))
            g.FillRectangle(sky, 0, 0, w, Math.Max(0, Math.Min(h, horizon)))
            If horizon < h Then g.FillRectangle(ground, 0, Math.Max(0, horizon), w, h - Math.Max(0, horizon))
            Dim poleW As Integer = Math.Max(2, CInt(pxPerDeg * 2))
            For a As Integer = 0 To 330 Step 30
                Dim d As Double = a - p.Pan
                If d > 180 Then d -= 360
                If d < -180 Then d += 360
                If Math.Abs(d) <= fov / 2 + 3 Then
                    Dim x As Integer = CInt(w / 2 + d * pxPerDeg)
                    Dim top As Integer = horizon - CInt(pxPerDeg * 8)
                    g.FillRectangle(pole, x - poleW \ 2, top, poleW, Math.Max(1, horizon + CInt(pxPerDeg * 2) - top))
                    DrawText(g, CStr(a) & "°", x - poleW, top - 16, 9, Color.White)
                End If
            Next
            Dim period As Integer = 8000
            Dim phase As Double = (f.ClockTicks \ TimeSpan.TicksPerMillisecond Mod period) / period
            Dim r As Integer = Math.Max(4, h \ 20)
            g.FillEllipse(ball, CInt(phase * (w + 2 * r)) - r, Math.Max(0, horizon) \ 2, 2 * r, 2 * r)
        End Using
        Dim t As New DateTime(f.ClockTicks)
        DrawText(g, hd.DeviceName, 8, 6, 12, Color.White)
        DrawText(g, "CH" & hd.Channel.ToString("00"), 8, 26, 12, Color.White)
        DrawText(g, t.ToString("yyyy-MM-dd HH:mm:ss"), Math.Max(8, w - 190), 6, 12, Color.White)
        DrawText(g, String.Format("P {0:0.0}  T {1:0.0}  Z {2:0.0}x  F {3:0}  I {4:0}", p.Pan, p.Tilt, p.Zoom, p.Focus, p.Iris), 8, h - 24, 10, Color.Yellow)
    End Sub

    Private Sub DrawText(g As Graphics, s As String, x As Integer, y As Integer, size As Single, c As Color)
        Try
            Using fnt As New Font(FontFamily.GenericSansSerif, size, FontStyle.Bold, GraphicsUnit.Pixel),
                  shadow As New SolidBrush(Color.Black), br As New SolidBrush(c)
                g.DrawString(s, fnt, shadow, x + 1, y + 1)
                g.DrawString(s, fnt, br, x, y)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Applies brightness, contrast, saturation, hue (1..10, 6 = as seen) and the iris light to a colour.
    ''' </summary>
    Private Function Adjust(c As Color, colour As Integer(), light As Double) As Color
        Dim hue As Double = (c.GetHue() + (colour(3) - 6) * 20 + 360) Mod 360
        Dim sat As Double = Math.Max(0, Math.Min(1, c.GetSaturation() * colour(2) / 6))
        Dim lum As Double = c.GetBrightness()
        lum = (lum - 0.5) * (1 + (colour(1) - 6) * 0.15) + 0.5
        lum = lum * (light / 0.6) + (colour(0) - 6) * 0.06
        lum = Math.Max(0, Math.Min(1, lum))
        Return FromHsl(hue, sat, lum)
    End Function

    Private Function FromHsl(h As Double, s As Double, l As Double) As Color
        Dim q As Double = If(l < 0.5, l * (1 + s), l + s - l * s)
        Dim p As Double = 2 * l - q
        Dim hk As Double = h / 360
        Dim rgb(2) As Integer
        Dim ts As Double() = {hk + 1 / 3, hk, hk - 1 / 3}
        For i As Integer = 0 To 2
            Dim t As Double = ts(i)
            If t < 0 Then t += 1
            If t > 1 Then t -= 1
            Dim v As Double
            If t < 1 / 6 Then
                v = p + (q - p) * 6 * t
            ElseIf t < 1 / 2 Then
                v = q
            ElseIf t < 2 / 3 Then
                v = p + (q - p) * (2 / 3 - t) * 6
            Else
                v = p
            End If
            rgb(i) = CInt(Math.Max(0, Math.Min(255, v * 255)))
        Next
        Return Color.FromArgb(rgb(0), rgb(1), rgb(2))
    End Function

    Public Function Render(hd As SimStreamHeader, f As SimFrame, w As Integer, h As Integer) As Bitmap
        Dim bmp As New Bitmap(Math.Max(1, w), Math.Max(1, h))
        Using g As Graphics = Graphics.FromImage(bmp)
            Draw(g, bmp.Width, bmp.Height, hd, f)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Writes a picture file of the frame at the stream's size: JPEG for .jpg/.jpeg, PNG for .png,
    ''' else BMP. False when the file cannot be written.
    ''' </summary>
    Public Function SavePicture(hd As SimStreamHeader, f As SimFrame, fileName As String) As Boolean
        Try
            Dim fmt As ImageFormat = ImageFormat.Bmp
            Select Case LCase(Path.GetExtension(fileName))
                Case ".jpg", ".jpeg" : fmt = ImageFormat.Jpeg
                Case ".png" : fmt = ImageFormat.Png
            End Select
            Using bmp As Bitmap = Render(hd, f, hd.Width, hd.Height),
                  fs As New FileStream(SimState.LocalPath(fileName), FileMode.Create, FileAccess.Write)
                bmp.Save(fs, fmt)
            End Using
            Return True
        Catch ex As Exception
            SimState.WriteLog("SavePicture " & fileName & ": " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Paints a frame into a window on its own thread (at most one paint waiting per painter), then
    ''' lets the draw callback draw over it through a device context.
    ''' </summary>
    Friend Class WindowPainter
        Private ReadOnly m_Control As Control
        Private m_Pending As Integer

        Public Sub New(hWnd As IntPtr)
            ' Control.FromHandle finds only windows owned by a control of this process, so any
            ' other handle leaves the painter without a window and nothing is shown, unlike the
            ' vendor SDK, which draws into any window handle.
            If hWnd <> IntPtr.Zero Then m_Control = Control.FromHandle(hWnd)
        End Sub

        Public ReadOnly Property HasWindow As Boolean
            Get
                Return m_Control IsNot Nothing
            End Get
        End Property

        Public Sub Paint(hd As SimStreamHeader, f As SimFrame, Optional drawFun As ClsHCNetSDK.DRAWFUN = Nothing, Optional realHandle As Integer = -1, Optional dwUser As UInteger = 0)
            Dim ctl As Control = m_Control
            If ctl Is Nothing OrElse ctl.IsDisposed OrElse Not ctl.IsHandleCreated Then Return
            If Interlocked.Exchange(m_Pending, 1) = 1 Then Return
            Try
                ctl.BeginInvoke(New MethodInvoker(
                    Sub()
                        Interlocked.Exchange(m_Pending, 0)
                        Try
                            If ctl.IsDisposed Then Return
                            Dim sz As Size = ctl.ClientSize
                            If sz.Width <= 0 OrElse sz.Height <= 0 Then Return
                            Using bmp As Bitmap = Render(hd, f, sz.Width, sz.Height)
                                If drawFun IsNot Nothing Then
                                    Using g As Graphics = Graphics.FromImage(bmp)
                                        Dim hdc As IntPtr = g.GetHdc()
                                        Try
                                            drawFun(realHandle, hdc, dwUser)
                                        Finally
                                            g.ReleaseHdc(hdc)
                                        End Try
                                    End Using
                                End If
                                Using cg As Graphics = ctl.CreateGraphics()
                                    cg.DrawImageUnscaled(bmp, 0, 0)
                                End Using
                            End Using
                        Catch ex As Exception
                        End Try
                    End Sub))
            Catch ex As Exception
                Interlocked.Exchange(m_Pending, 0)
            End Try
        End Sub

        ''' <summary>
        ''' Lets the window repaint itself without the picture.
        ''' </summary>
        Public Sub Clear()
            Dim ctl As Control = m_Control
            If ctl Is Nothing OrElse ctl.IsDisposed OrElse Not ctl.IsHandleCreated Then Return
            Try
                ctl.BeginInvoke(New MethodInvoker(Sub() If Not ctl.IsDisposed Then ctl.Invalidate()))
            Catch ex As Exception
            End Try
        End Sub
    End Class
End Module
