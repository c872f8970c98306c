''' <summary>
''' Pairs a source path, an optional destination path and a one-byte action code taken from the four
''' shared values below.
''' </summary>
Public Structure SyncAction
    Public sourcePath As String
    Public destinationPath As String
    Public action As Byte

    ''' <summary>
    ''' These action codes are shared fields rather than constants, so any code can reassign them.
    ''' </summary>
    Public Shared actionCopyFile As Byte = 0
    Public Shared actionCreateDirectory As Byte = 1
    Public Shared actionDeleteFile As Byte = 2
    Public Shared actionDeleteDirectory As Byte = 3

    ''' <summary>
    ''' This overload leaves destinationPath as Nothing.
    ''' </summary>
    Public Sub New(ByVal sourcePath As String, ByVal action As Byte)
        Me.sourcePath = sourcePath
        Me.action = action
    End Sub

    Public Sub New(ByVal sourcePath As String, ByVal destinationPath As String, ByVal action As Byte)
        Me.sourcePath = sourcePath
        Me.destinationPath = destinationPath
        Me.action = action
    End Sub

End Structure
