''' <summary>
''' Selects which compile to run; unspecified makes Main reject the arguments.
''' </summary>
Friend Enum vsdocmanOperations
    compileProject = 0
    compileSolution = 1
    compileSolutionToSingle = 2
    unspecified = 3
End Enum
