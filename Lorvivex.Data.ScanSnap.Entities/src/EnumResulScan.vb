''' <summary>
''' Explicit values from 0 to 13 group the failures: reserving is 4 to 6, releasing is 7 to 10 and
''' scanning is 11 to 13. The names after them are the ones the scanning service sets; 14 and 15
''' are the missing and empty result files. Reordering members leaves these numbers unchanged.
''' </summary>
Public Enum EnumResulScan
 Success = 0
 CanceledByUser = 1
 UnknownError = 2
 ScanSnapManagerMustBeRunning = 3
 Error_Reserving_Scanner_Scanning_Or_Showing_The_ScanSnap_Manager_dialog_box = 4
 Error_Reserving_Scanner_Invalid_AppName_was_specified = 5
 Error_Reserving_Scanner_Parameter_error = 6
 Error_Releasing_Scanner_Scanning_Or_Showing_The_ScanSnap_Manager_dialog_box = 7
 Error_Releasing_Scanner_Invalid_AppName_was_specified_or_AppName_different_from_the_Reserve_command_was_passed = 8
 Error_Releasing_Scanner_Control_privileges_have_been_released_The_command_was_issued_while_control_privileges_were_not_reserved = 9
 Error_Releasing_Scanner_Parameter_error = 10
 Error_Scanner_Scanning_Or_Showing_The_ScanSnap_Manager_dialog_box = 11
 Error_Scanner_Parameter_error = 12
 Error_Scanner_A_status_in_which_scanning_is_not_possible_such_as_when_the_ScanSnap_is_not_connected_or_when_the_ScanSnap_is_in_use_with_a_mobile_device = 13
 Good = Success
 ScanCanceled = CanceledByUser
 ScanFailed = UnknownError
 ScansnapSoftwareNotRunning = ScanSnapManagerMustBeRunning
 ScanSnapManagerBusy = Error_Releasing_Scanner_Scanning_Or_Showing_The_ScanSnap_Manager_dialog_box
 ScanIniFileBusy = Error_Scanner_Scanning_Or_Showing_The_ScanSnap_Manager_dialog_box
 AnotherScanRunning = Error_Scanner_A_status_in_which_scanning_is_not_possible_such_as_when_the_ScanSnap_is_not_connected_or_when_the_ScanSnap_is_in_use_with_a_mobile_device
 FileIni = 14
 DataFile = 15
End Enum
