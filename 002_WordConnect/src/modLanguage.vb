''' <summary>
''' Returns short UI texts by number in German or English. Each call reads the shared Language
''' field: exactly "D" selects German, and any other value, including an unset one, gives English.
''' Only the numbers 5, 28 to 32 and 58 are defined; any other number falls through the Select and
''' the function returns Nothing.
''' </summary>
Public Module modLanguage
    ''' <summary>
    ''' Public and module-wide, so one assignment switches the language for every later GetString
    ''' call.
    ''' </summary>
    Public Language As String
    Public Function GetString(ByVal Nr As Int32) As String

        Select Case Nr
            Case 5
                If Language = "D" Then
                    GetString = "Abbrechen"
                Else
                    GetString = "Cancel"
                End If

            Case 28
                If Language = "D" Then
                    GetString = "Firmen"
                Else
                    GetString = "Companies"
                End If

            Case 29
                If Language = "D" Then
                    GetString = "Gruppen"
                Else
                    GetString = "Groups"
                End If
            Case 30
                If Language = "D" Then
                    GetString = "Bitte markieren Sie die gewünschten Firmen"
                Else
                    GetString = "Please select companies."
                End If
            Case 31
                If Language = "D" Then
                    GetString = "Bitte markieren Sie die gewünschten Gruppen"
                Else
                    GetString = "Please select groups."
                End If
            Case 32
                If Language = "D" Then
                    GetString = "Übernehmen"
                Else
                    GetString = "Apply"
                End If
            Case 58
                If Language = "D" Then
                    GetString = "Baumansicht"
                Else
                    GetString = "Tree-View"
                End If
        End Select
    End Function
End Module
