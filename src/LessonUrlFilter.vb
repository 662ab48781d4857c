''' <summary>
''' Tells whether a skill entry {number, name, URL} belongs to the lesson whose address part
''' ("unit/N/level/M") Main read from the browser; "legendary" in a URL is read as "level", as Main does.
''' </summary>
Public Class LessonUrlFilter
    Public Property LessonId As String

    Public Sub New(lessonId As String)
        Me.LessonId = lessonId
    End Sub

    Public Function MatchesLessonUrl(dovednost As Object()) As Boolean
        Return LessonId <> "" AndAlso dovednost(2).ToString.Replace("legendary", "level").EndsWith(LessonId)
    End Function
End Class
