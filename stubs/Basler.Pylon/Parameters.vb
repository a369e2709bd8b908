' Stand-in for the camera's SDK (Basler.Pylon): the camera's parameters, named as ctrlVideo names
' them. Each keeps the value set on it and gives it back.

Public Class ParameterName
    Public ReadOnly Name As String

    Public Sub New(ByVal name As String)
        Me.Name = name
    End Sub
End Class

Public NotInheritable Class PLCamera
    Public Shared ReadOnly Width As New ParameterName("Width")
    Public Shared ReadOnly Height As New ParameterName("Height")
    Public Shared ReadOnly BslLightControlMode As New OnOffName("BslLightControlMode")
    Public Shared ReadOnly BslLightDeviceOperationMode As New OnOffName("BslLightDeviceOperationMode")
    Public Shared ReadOnly BslLightDeviceSelector As New DeviceSelectorName("BslLightDeviceSelector")
    Public Shared ReadOnly BslLightDeviceMaxCurrent As New ParameterName("BslLightDeviceMaxCurrent")
    Public Shared ReadOnly BslLightDeviceBrightness As New ParameterName("BslLightDeviceBrightness")
    Public Shared ReadOnly BslLightDeviceClearLastError As New ParameterName("BslLightDeviceClearLastError")
    Public Shared ReadOnly BslLightControlEnumerateDevices As New ParameterName("BslLightControlEnumerateDevices")

    Public Class OnOffName
        Inherits ParameterName
        Public ReadOnly [On] As String = "On", Off As String = "Off"

        Public Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub
    End Class

    Public Class DeviceSelectorName
        Inherits ParameterName
        Public ReadOnly Device1 As String = "Device1"

        Public Sub New(ByVal name As String)
            MyBase.New(name)
        End Sub
    End Class
End Class

Public Class ParameterCollection
    Private ReadOnly values As New Dictionary(Of String, Object)

    Default Public ReadOnly Property Item(ByVal name As ParameterName) As Parameter
        Get
            Return New Parameter(values, name.Name)
        End Get
    End Property
End Class

Public Class Parameter
    Private ReadOnly values As Dictionary(Of String, Object)
    Private ReadOnly key As String

    Friend Sub New(ByVal values As Dictionary(Of String, Object), ByVal key As String)
        Me.values = values
        Me.key = key
    End Sub

    ''' <summary>
    ''' This camera takes any integer as it is, so no correction is needed.
    ''' </summary>
    Public Sub SetValue(ByVal value As Object, Optional ByVal correction As IntegerValueCorrection = IntegerValueCorrection.None)
        SyncLock values
            values(key) = value
        End SyncLock
    End Sub

    Public Function GetValue() As Object
        SyncLock values
            Return If(values.ContainsKey(key), values(key), Nothing)
        End SyncLock
    End Function

    ''' <summary>
    ''' Commands have nothing to do on a camera with no light device to reset or enumerate.
    ''' </summary>
    Public Sub Execute()
    End Sub
End Class

Public Enum IntegerValueCorrection
    None
    Nearest
End Enum

Public NotInheritable Class Configuration
    Public Shared Sub AcquireContinuous(ByVal sender As Object, ByVal e As EventArgs)
        CType(sender, Camera).Parameters(New ParameterName("AcquisitionMode")).SetValue("Continuous")
    End Sub
End Class
