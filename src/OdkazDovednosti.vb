''' <summary>
''' Turns a link clicked in the log into the form of a skill address stored in the Units rows.
''' </summary>
Public Module OdkazDovednosti
    Public Function NaAdresu(odkaz As String) As String
        Return odkaz.Trim()
    End Function
End Module
