''' <summary>
''' Holds only constants with no behaviour; each value is a help topic tag, and a wrong number here
''' opens a different topic rather than failing.
''' </summary>
Module HelpCntx
    ' Following are defined within PakScope_TLB's saved HtmlHelpIDS enum
    ' And must be set here to be the same numbers as are defined in PakScope_TLB's
    ' interface, in events IAppRouter.onHelp(ByVal helpTag As Integer)

    Public Const PC_Side__Programs_Generated_by_HIDmaker As Short = 1001

    ''' <summary>
    ''' The topics run consecutively from 1001; these Short values widen without loss to the Integer
    ''' helpTag that onHelp takes.
    ''' </summary>
    Public Const Compiling_and_Running_the_Program_s_ As Short = 1002
    Public Const Get_the_Peripheral_Running_FIRST As Short = 1003
    Public Const Using_Windows_Device_Manager As Short = 1004
    Public Const Peripheral_Device_Problems As Short = 1005
    Public Const Using_HIDmaker_Test_Suite__Sold_Separately_ As Short = 1006
    Public Const Running_the_PC_Side_Program As Short = 1007
    Public Const Modifying_the_Program_s_ As Short = 1008
    Public Const Make_Copies_of_the_Originals As Short = 1009
    Public Const Modification_1__Add__Real_I_O__To_the_Peripheral As Short = 1010
    Public Const Modification_2__Add_Random_Outputs_to_the_PC_Program As Short = 1011
    Public Const Refine_the_Peripheral_Code As Short = 1012
    Public Const Refine_the_PC_Program As Short = 1013
    Public Const Parts__and_Modules__of_the_PC_Program As Short = 1014
    Public Const Troubleshooting_Guide_for_HIDmaker_Projects As Short = 1015
    Public Const Windows_device_manager_error__Device_cannot_start__Code_10__ As Short = 1016
    Public Const Host_computer_reboots_when_device_is_attached As Short = 1017
    ''' <summary>
    ''' The list ends here at 1018, with no gaps between 1001 and this value.
    ''' </summary>
    Public Const Errors_in_reading_or_writing_scaled_values As Short = 1018

End Module
