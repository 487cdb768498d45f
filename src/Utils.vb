Namespace ExportExcel
Public Module Utils

    Public Enum MSApplications
        EXCEL
    End Enum

    ''' <summary>
    ''' True when the application can be started through its ProgId ("Excel.Application").
    ''' </summary>
    Public Function isInstalled(ByVal application As MSApplications) As Boolean
        Try
            CreateObject(StrConv(application.ToString(), VbStrConv.ProperCase) & ".Application").Quit()
            Return True
        Catch
            Return False
        End Try
    End Function
End Module
End Namespace
