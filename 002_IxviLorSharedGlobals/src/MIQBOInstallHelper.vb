<CLSCompliant(True)>
Public Class MIQBOInstallHelper
  ''' <summary>
  ''' Members take implicit values from 0 in declaration order, matching the trailing comments, so
  ''' inserting or reordering members changes the numeric codes callers receive.
  ''' </summary>
  Public Enum ReturnCode As Integer
    Failure                    ' 0
    Success                    ' 1
    Windows7ServicePack1Needed         ' 2
    RegistryKeyAdded                ' 3
    RegistryKeyUpdated               ' 4
    RegistryKeyUnchanged               ' 5
    InstallSuccessRegistryKeysAdded       ' 6
    InstallSuccessRegistryKeysUpdated      ' 7
    ' Names 006's QBO connector and options use, by meaning.
    Windows7NotSPECompliantReturnCode = Windows7ServicePack1Needed
    KeysAddedReturnCode = RegistryKeyAdded
    UpdatedExistingKeyValueReturnCode = RegistryKeyUpdated
    ErrorAddingKeysReturnCode = Failure
    Windows7NotDetectedReturnCode = RegistryKeyUnchanged
    Windows7TLSRegistryKeys_KeysAdded = InstallSuccessRegistryKeysAdded
    Windows7TLSRegistryKeys_KeysUpdated = InstallSuccessRegistryKeysUpdated
  End Enum
End Class
