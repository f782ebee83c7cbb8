Namespace VB6

    ''' <summary>
    ''' STAND-IN for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility.VB6), which
    ''' cannot be had here; it holds only the member the program calls.
    ''' </summary>
    Public Module Support

        ''' <summary>
        ''' Returns the string stored under the number ID among the string resources of the program
        ''' that calls it, and throws when none is stored.
        ''' </summary>
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function LoadResString(ByVal ID As Integer) As String
            Dim program As [Assembly] = [Assembly].GetCallingAssembly()
            For Each name As String In program.GetManifestResourceNames()
                If name.EndsWith(".resources") Then
                    Dim text As String = New ResourceManager(name.Substring(0, name.Length - ".resources".Length), program).GetString(CStr(ID))
                    If text IsNot Nothing Then Return text
                End If
            Next
            Throw New ArgumentException("No string resource is stored under " & ID)
        End Function

    End Module

End Namespace
