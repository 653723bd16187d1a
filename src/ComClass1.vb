''' <summary>
''' Marks the class for COM exposure, using the three GUID constants as its class, interface and
''' events IDs; apart from them it has only a public parameterless constructor.
''' </summary>
<ComClass(ComClass1.ClassId, ComClass1.InterfaceId, ComClass1.EventsId)> _
Public Class ComClass1

#Region "COM GUIDs"
    Public Const ClassId As String = "fa6e4d30-3d3e-4e47-8bb9-c293ca503aac"
    Public Const InterfaceId As String = "44ad5790-4598-4ee0-beb8-ff7d54a5e890"
    Public Const EventsId As String = "a3bac559-3c0a-49d9-b8c4-51437c0cbe31"
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

End Class
