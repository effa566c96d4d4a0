' Stand-in for the BlinkStickUniversal library and its USB device: one BlinkStick stands
' plugged in, and it prints each report that reaches it.
Namespace BlinkStickUniversal
    Public Enum BlinkStickDeviceEnum
        BlinkStickPro
    End Enum

    Public Class RgbColor
        Public Property R As Byte
        Public Property G As Byte
        Public Property B As Byte

        Public Shared Function FromRgb(r As Byte, g As Byte, b As Byte) As RgbColor
            Return New RgbColor With {.R = r, .G = g, .B = b}
        End Function
    End Class

    Public Class BlinkStick
        Private Shared ReadOnly PluggedIn As New BlinkStick

        ' Finds none while BLINKSTICK_UNPLUGGED is set.
        Public Shared Function FindFirstAsync() As Task(Of BlinkStick)
            Return Task.FromResult(If(Environment.GetEnvironmentVariable("BLINKSTICK_UNPLUGGED") Is Nothing, PluggedIn, Nothing))
        End Function

        Public Function OpenDeviceAsync(device As BlinkStickDeviceEnum) As Task
            Console.WriteLine("opened " & device.ToString())
            Return Task.CompletedTask
        End Function

        Public WriteOnly Property Mode As Byte
            Set(value As Byte)
                Console.WriteLine("mode " & value)
            End Set
        End Property

        ' Completes after the USB transfer, which gives the caller's thread back meanwhile.
        Public Async Function SetColorAsync(channel As Byte, index As Byte, color As RgbColor) As Task
            Console.WriteLine($"channel {channel} LED {index} = #{color.R:X2}{color.G:X2}{color.B:X2}")
            Await Task.Delay(1)
        End Function
    End Class
End Namespace
