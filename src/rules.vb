''' <summary>
''' Declares the public module rules, which holds no members or state.
''' </summary>
Public Module rules

End Module
