Module modClassIDGenerator
    'Use this module to generate a unique handle for debug statements.
    '  it uses a sequentially generated number to ensure that each value
    '  returned by GetNextClassDebugID is going to be unique.

    Private mlngClassID As Integer

    ''' <summary>
    ''' Each call bumps the shared counter before returning it, so starting from the field's default
    ''' of 0 the IDs run 1, 2, 3.
    ''' </summary>
    Public Function GetNextClassDebugID() As Integer
        mlngClassID = mlngClassID + 1
        GetNextClassDebugID = mlngClassID
    End Function
End Module
