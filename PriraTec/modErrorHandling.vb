Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' Errors flow one way: a caller passes a custom number and a source to RaiseError, which gets the
''' message text from GetErrorTextFromResource and then raises the number offset by vbObjectError.
''' </summary>
Module modErrorHandling
    'This module should contain common error handling
    '  reuseable code for a project.  It enforces a "corporate
    '  standard" to how the project will raise errors and read
    '  error values from resource files.

    Public Const MyObjectError1 As Short = 1000
    ''' <summary>
    ''' Passed as ErrorNumber to RaiseError, MyObjectError2 is raised as -2147221504 + 1010 =
    ''' -2147220494, and its text is looked up under the resource key "1010".
    ''' </summary>
    Public Const MyObjectError2 As Short = 1010
    Public Const MyObjectErrorN As Short = 1234
    ''' <summary>
    ''' MyUnhandledError is raised as -2147221504 + 9999 = -2147211505, with its text read from the
    ''' resource key "9999".
    ''' </summary>
    Public Const MyUnhandledError As Short = 9999

    ''' <summary>
    ''' ErrorNum is ByRef but never changed here; its decimal text, such as "1000", is the key
    ''' looked up in ErrorResource.
    ''' </summary>
    Private Function GetErrorTextFromResource(ByRef ErrorNum As Integer) As String
        'Return the specified error message text from the
        '  resource file based upon the API function definitions
        'See "auto .resx file generation" under the project properties
        '  in the IDE for this to work.  We use the .NET common
        '  resource files to store the description text so
        '  TextCompare-type features will work.

        On Error GoTo GetErrorTextFromResource_Err

        '  Use the ErrorNumber to read the appropriate

        '  description text from the VB common resource file
        '  which is a binary readable file.  Private strings
        '  are stored in the Form... *.resx files
        '  +++

        'To use this section, rename the
        '  associated *.resx file to Form...
        '  A number with no native string table entry makes it throw; the lookup below still runs.
        On Error Resume Next
        GetErrorTextFromResource = VB6.LoadResString(ErrorNum)
        On Error GoTo GetErrorTextFromResource_Err

        '-v-v
        '  The public strings are stored in the My.Resources
        '      instance	of VB.Net
        GetErrorTextFromResource = My.Resources.ErrorResource.ResourceManager.GetString(CStr(ErrorNum))
        '  +++

GetErrorTextFromResource_End:
        ' Leaving before the handler label keeps a successful lookup from falling through and
        ' being overwritten by the fallback text.
        Exit Function

' Only an error from the My.Resources lookup lands here; a key missing from
' ResourceManager.GetString yields Nothing rather than an error, so that case never reaches this
' handler.
GetErrorTextFromResource_Err:
        'probably could not open the resource/message file

        GetErrorTextFromResource = "An unknown error has occurred!"
        ' Resume clears the pending error and jumps to the exit, so a failed lookup hands the
        ' caller the fallback message instead of an exception.
        Resume GetErrorTextFromResource_End

    End Function

    ''' <summary>
    ''' Always ends in an exception: Err.Raise throws with Source as its source and the looked-up or
    ''' fallback text as its description, so ErrorNumber 1234 (MyObjectErrorN) raises -2147221504 +
    ''' 1234 = -2147220270.
    ''' </summary>
    Public Sub RaiseError(ByRef ErrorNumber As Integer, ByRef Source As String)
        'Raise custom "corporate standard" errors to the caller

        'Add the custom error constant to the VbObjectError constand
        '  to obtain a unique error number that is greater than the
        '  constant value definition -2147221504 or &H80040000
        '
        'When the errors are passed back to
        '  VB6.X, the number is turned back into the original custom
        '  error constant by the VB runtime adding -2147221504.
        '
        ' VB6.X Code example:
        '  Err.Raise MyObjectError1 + 1, "MyObject.Method"
        '  or
        '  Err.Raise MYObjectError1 + MYObjectErrorN, "MyObject.Method"
        '
        'To get the Description of custom errors
        '  we leverage the common resource file to store it
        '  and auto generate that into the Form... *.resx files
        'See "auto .resx file generation" under the project properties
        '  in the IDE for this to work.  We use the .NET common
        '  resource files to store the description text so
        '  TextCompare-type features will work.


        'get the text of the error to pass back to the VB runtime
        Dim strErrorText As String = GetErrorTextFromResource(ErrorNumber)

        'the approach below leverage the VBObjectError to
        '  create an error outside the system error range
        '  then we can the error directly back to VB6 directly
        '  without having to remap it to the higher number and
        '  then resolve it back to our defined value.
        '  So our defined error values MyErrorObject1 = 1000
        '  would yield 1000 + -2147221504 = means -2147220504

        'add our custom error constant to the VbObjectError constant
        '  to get our unique value and return it back
        '  we'll call LOAD RESOURCE to get the description Text for
        '  the error associated with the passed value
        Err.Raise(vbObjectError + ErrorNumber, Source, strErrorText)

    End Sub

End Module
