''' <summary>
''' A tree node that carries the record it shows: DeviceFileParams, DeviceFamilyParams,
''' DevicePartParams or DeviceScripts, or Nothing for a group node.
''' </summary>
Public Class LeafInfoNode
    Inherits TreeNode
    Public LinkObj As Object

    ''' <summary>
    ''' TreeNode.Clone makes the copy of a derived node through this constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal text As String, ByVal linkObj As Object)
        MyBase.New(text)
        Me.LinkObj = linkObj
    End Sub
End Class
