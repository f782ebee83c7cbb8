Namespace VB6

    ''' <summary>
    ''' STAND-IN for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility.VB6), which
    ''' cannot be had here; it holds only the member the program calls.
    ''' </summary>
    Public Module Support

        ''' <summary>
        ''' Returns the string stored under the number ID in the native string table (the Win32
        ''' resources) of the program that calls it, and throws when none is stored there.
        ''' </summary>
        <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)> _
        Public Function LoadResString(ByVal ID As Integer) As String
            Dim image() As Byte = IO.File.ReadAllBytes([Assembly].GetCallingAssembly().Location)
            Dim pe As Integer = BitConverter.ToInt32(image, &H3C)
            Dim optionalHeader As Integer = pe + 24
            ' Data directory 2 of the optional header gives the resources; PE32+ has 16 more bytes before it.
            Dim directories As Integer = optionalHeader + If(BitConverter.ToUInt16(image, optionalHeader) = &H20B, 112, 96)
            Dim resources As Integer = BitConverter.ToInt32(image, directories + 16)
            Dim section As Integer = optionalHeader + BitConverter.ToUInt16(image, pe + 20)
            For i As Integer = 1 To BitConverter.ToUInt16(image, pe + 6)
                Dim address As Integer = BitConverter.ToInt32(image, section + 12)
                If resources <> 0 AndAlso resources >= address AndAlso resources < address + BitConverter.ToInt32(image, section + 8) Then
                    Dim toFile As Integer = BitConverter.ToInt32(image, section + 20) - address
                    Dim root As Integer = resources + toFile
                    ' Strings (type 6) are kept sixteen to a block: block n + 1 holds IDs 16n to 16n + 15.
                    Dim entry As Integer = FindEntry(image, root, root, 6)
                    If entry >= 0 Then entry = FindEntry(image, root, entry, ID \ 16 + 1)
                    If entry >= 0 Then entry = FindEntry(image, root, entry, -1)
                    If entry >= 0 Then
                        Dim text As Integer = BitConverter.ToInt32(image, entry) + toFile
                        For skipped As Integer = 1 To ID Mod 16
                            text += 2 + 2 * BitConverter.ToUInt16(image, text)
                        Next
                        Dim length As Integer = BitConverter.ToUInt16(image, text)
                        If length > 0 Then Return System.Text.Encoding.Unicode.GetString(image, text + 2, 2 * length)
                    End If
                End If
                section += 40
            Next
            Throw New ArgumentException("No string resource is stored under " & ID)
        End Function

        ''' <summary>
        ''' Where the resource directory at the given offset keeps the entry with this id (the first
        ''' entry for -1), or -1 when it has none.
        ''' </summary>
        Private Function FindEntry(ByVal image() As Byte, ByVal root As Integer, ByVal directory As Integer, ByVal id As Integer) As Integer
            Dim count As Integer = CInt(BitConverter.ToUInt16(image, directory + 12)) + BitConverter.ToUInt16(image, directory + 14)
            For i As Integer = 0 To count - 1
                Dim entry As Integer = directory + 16 + 8 * i
                If id = -1 OrElse BitConverter.ToInt32(image, entry) = id Then
                    Return root + (BitConverter.ToInt32(image, entry + 4) And &H7FFFFFFF)
                End If
            Next
            Return -1
        End Function

    End Module

End Namespace
