''' <summary>
''' Reads and changes printers on the local computer (".") through WMI, binding late to the
''' root\cimv2 namespace on each call. printer_get_default and printer_list read Win32_Printer
''' instances, and printer_set_default calls SetDefaultPrinter on the named printer. textbox_height
''' is a separate layout estimate. Failures are handled differently: printer_set_default swallows
''' errors, printer_list returns Nothing, and printer_get_default lets them propagate.
''' </summary>
Public Class Class_h_print

    'weitere Funktionen : http://msdn.microsoft.com/en-us/library/aa394363(v=vs.85).aspx


    Public Shared Function printer_get_default() As String

        Dim c As String
        Dim objWMIService As Object
        Dim objItems As Object
        Dim objItem As Object
        Dim xname As String
        xname = ""
        c = "."
        objWMIService = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & c & "\root\cimv2")
        objItems = objWMIService.ExecQuery("Select * from Win32_Printer where default = true")
        ' If several printers report being default, the last name wins; if none does, the result
        ' is an empty string.
        For Each objItem In objItems
            xname = objItem.name
        Next
        printer_get_default = xname

    End Function


    Public Shared Sub printer_set_default(xdruckername As String)

        Dim c As String
        Dim objWMIService As Object
        Dim objItems As Object
        Dim objItem As Object

        Try
            c = "."
            objWMIService = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & c & "\root\cimv2")
            ' Backslashes and single quotes are escaped for the WQL string literal, since network
            ' printer names contain backslashes.
            objItems = objWMIService.ExecQuery("Select * from Win32_Printer where name = '" & Replace(Replace(xdruckername, "\", "\\"), "'", "\'") & "'")
            For Each objItem In objItems
                objItem.SetDefaultPrinter()
            Next
        Catch ex As Exception
        End Try

    End Sub

    Public Shared Function printer_list() As DataTable


        Dim computer As String
        Dim objWMIService As Object
        Dim objDevices As Object
        Dim device As Object

        Dim xdt_drucker As New DataTable
        Dim xdc As DataColumn
        Dim xdr As DataRow

        xdt_drucker.TableName = "Drucker"

        xdc = New DataColumn
        xdc.ColumnName = "Drucker"
        xdc.DataType = System.Type.GetType("System.String")
        xdc.AllowDBNull = True
        xdc.MaxLength = 250
        xdt_drucker.Columns.Add(xdc)


        Try

            computer = "."

            objWMIService = GetObject("winmgmts:{impersonationLevel=impersonate}!\\" & computer & "\root\cimv2")
            objDevices = objWMIService.ExecQuery("Select * from Win32_Printer")

            ' With no printers the function returns Nothing rather than an empty table.
            If objDevices.count > 0 Then
                For Each device In objDevices

                    xdr = xdt_drucker.NewRow
                    xdr.Item("drucker") = device.name
                    xdt_drucker.Rows.Add(xdr)

                Next
                printer_list = xdt_drucker
            End If

        Catch ex As Exception
            printer_list = Nothing
        End Try

    End Function

    Public Shared Function textbox_height(S As SizeF, B As Double) As Double

        If S.Width > B Then
            ' Scales the height by how many widths of B the text needs; for example, width 300, B
            ' 100 and height 15 give 45. The ratio is not rounded up to whole lines.
            textbox_height = (S.Width / B) * S.Height
        Else
            textbox_height = S.Height
        End If


    End Function


End Class
