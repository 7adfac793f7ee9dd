''' <summary>
''' An empty module with no members, so it adds no behaviour to the program.
''' </summary>
Module Module6

End Module
