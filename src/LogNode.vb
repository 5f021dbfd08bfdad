'1件の記事。ChildNodes にその記事へのレスを持つ
Public Class LogNode
    ''' <summary>
    ''' Each log line packs the date, name, subject, text and "[ID]PID" fields that end up in these
    ''' members.
    ''' </summary>
    Public PostDate As String
    Public UserName As String
    Public Subject As String
    Public Email As String
    Public Comment As String
    Public AttachFileName As String
    Public ID As Integer
    Public PID As Integer
    Public ResNo As Integer
    ''' <summary>
    ''' Starts as an empty list, so replies can be added to any node at once.
    ''' </summary>
    Public ChildNodes As New List(Of LogNode)
End Class
