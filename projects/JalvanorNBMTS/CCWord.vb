''' <summary>
''' Characters the Word report writes between the cells of a line.
''' </summary>
Friend Class CCWord

    Friend Enum CharacterCode
        ddCharacterCodeTab = 9
    End Enum

    ''' <summary>
    ''' Returns the character of the code as a string, e.g. a tab for ddCharacterCodeTab.
    ''' </summary>
    Friend Shared Function GetCharacterString(ByVal Code As CharacterCode) As String
        Return ChrW(Code)
    End Function

End Class
