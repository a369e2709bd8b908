''' <summary>
''' The caller's part: connects to the driver service, initializes it, shows its display and
''' terminates it once Enter is pressed.
''' </summary>
Module modExample

    ''' <summary>
    ''' Prints each callback that the service sends.
    ''' </summary>
    Public Class StatusPrinter
        Implements iDriverCallback
        Public ReadOnly InitDoneSignal As New Threading.ManualResetEvent(False)

        Public Sub UpdateStatus(ByVal stat As String, ByVal progress As Double) Implements iDriverCallback.UpdateStatus
            Console.WriteLine("UpdateStatus: " & stat & " (" & progress & ")")
        End Sub
        Public Sub MoveLens(ByVal eqn As Double) Implements iDriverCallback.MoveLens
            Console.WriteLine("MoveLens: " & eqn)
        End Sub
        Public Sub LEDDimmer(ByVal lednum As Byte, ByVal pwr As Single) Implements iDriverCallback.LEDDimmer
            Console.WriteLine("LEDDimmer: " & lednum & " " & pwr)
        End Sub
        Public Sub TurnLEDON(ByVal LedNum As Byte) Implements iDriverCallback.TurnLEDON
            Console.WriteLine("TurnLEDON: " & LedNum)
        End Sub
        Public Sub InitDone() Implements iDriverCallback.InitDone
            Console.WriteLine("InitDone")
            InitDoneSignal.Set()
        End Sub
    End Class

    Sub Main()
        Dim printer As New StatusPrinter
        Dim proxy As New clsProxy(New InstanceContext(printer), "iDriver")
        proxy.SetCallback()
        proxy.Initialize("VDB10Example")
        printer.InitDoneSignal.WaitOne()
        proxy.ShowUserMenu()
        Console.WriteLine("The display is shown. Press Enter to terminate the driver.")
        Console.ReadLine()
        proxy.Terminate()
        ' Under Mono, Close on a duplex channel waits out its timeout; nothing is pending here.
        proxy.Abort()
    End Sub

End Module
