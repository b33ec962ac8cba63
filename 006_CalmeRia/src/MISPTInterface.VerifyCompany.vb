' VerifyCompany, which LogOn, the transfers and the Peachtree finders call before they read or
' write the company.
Partial Public Class MISPTInterface
    Inherits MIAccountingInterface

    ''' <summary>
    ''' True when Peachtree has a company open and it is the configured company (companyFileName,
    ''' compared without case or a trailing backslash). Otherwise False, and with showErrors an
    ''' error row naming the company that is open.
    ''' </summary>
    Public Function VerifyCompany(Optional ByVal showErrors As Boolean = True) As Boolean
        Dim openPath As String = ""
        Try
            If PeachtreeInstance IsNot Nothing AndAlso PeachtreeInstance.CompanyIsOpen Then
                openPath = CStr(PeachtreeInstance.CompanyPath)
                If String.Compare(openPath.TrimEnd("\"c), companyFileName.TrimEnd("\"c), True) = 0 Then
                    Return True
                End If
            End If
        Catch ex As Exception
            If showErrors Then InsertErrRow(errTable, 0, "", rmLocal.GetString("SPTcompanyChange"), 0, ex.Message, "", False)
            Return False
        End Try
        If showErrors Then InsertErrRow(errTable, 0, "", rmLocal.GetString("SPTcompanyChange"), 0, openPath, "", False)
        Return False
    End Function

End Class
