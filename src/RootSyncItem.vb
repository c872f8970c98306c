''' <summary>
''' Holds a source path paired with its destination path.
''' </summary>
Public Structure RootSyncItem
    Public sourcePath As String
    Public destinationPath As String

    Public Sub New(ByVal sourcePath As String, ByVal destinationPath As String)
        Me.sourcePath = sourcePath
        Me.destinationPath = destinationPath
    End Sub

    ''' <summary>
    ''' The text form shows the source path and omits the destination.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.sourcePath
    End Function
End Structure
