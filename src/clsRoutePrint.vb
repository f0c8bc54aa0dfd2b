' Reads and changes the Windows routing table by running route.exe and parsing the text that
' "route print" writes, through the command shell, to routePrint.txt in the application folder.
' GetRoute picks the default route with the lowest metric. AddRoute and DeleteRoute each run a
' route command, wait for it to exit, then print the table again and confirm the change by looking
' for a row that holds the route's addresses. All three share one output file, deleting it first
' and waiting for it to reappear, so they rely on running one at a time.
Imports System.IO
Imports System.Net

Public Class clsRoutePrint

    ''' <summary>
    ''' One row of the routing table; IPNetwork holds the netmask column and IPInterface the local
    ''' interface address.
    ''' </summary>
    Public Structure Route
        Public IPDestination As String
        Public IPNetwork As String
        Public IPGateway As String
        Public IPInterface As String
        Public Metric As Integer
    End Structure

    Public Function GetRoute() As Route
        Dim psi As ProcessStartInfo
        Dim P As Process
        Dim sReturn As String = Nothing
        Dim line As String = Nothing
        Dim ret As New Route
        Dim iMetric As Integer
        ret.Metric = 999
        Dim sPath As String = Application.StartupPath & "\routePrint.txt"
        ' Stale output must go, because the wait loop below treats the file's appearance as the
        ' sign that fresh output exists.
        If File.Exists(sPath) = True Then File.Delete(sPath)
        psi = New ProcessStartInfo()
        psi.FileName = Environment.GetEnvironmentVariable("COMSPEC")
        psi.Arguments = "/c route print > """ & sPath & """"
        psi.WorkingDirectory = ""
        psi.WindowStyle = ProcessWindowStyle.Hidden

        P = Process.Start(psi)
        Do Until File.Exists(sPath) = True
            ' Wait...
        Loop

        ' The file can exist before the shell finishes writing it, so the read is retried whenever
        ' opening or reading throws an IOException.
        Do
            Try
                Dim oReader As New StreamReader(sPath)
                sReturn = oReader.ReadToEnd
                oReader.Close()
                Dim sArray() As String = sReturn.Split(vbNewLine)
                For i As Integer = 0 To UBound(sArray)
                    sArray(i) = sArray(i).Replace(ControlChars.Lf, "").Replace(ControlChars.Tab, "").Replace(vbCrLf, "").Trim(" ")
                    If sArray(i).StartsWith("0.0.0.0") = True Then
                        line &= sArray(i)
                        iMetric = line.Substring(line.LastIndexOf(" "), line.Length - line.LastIndexOf(" "))
                        If iMetric < ret.Metric Then
                            ret.Metric = iMetric
                            ret.IPDestination = line.Substring(0, line.IndexOf(" "))
                            line = line.Remove(0, ret.IPDestination.Length).Trim
                            ret.IPNetwork = line.Substring(0, line.IndexOf(" "))
                            line = line.Remove(0, ret.IPNetwork.Length).Trim
                            ret.IPGateway = line.Substring(0, line.IndexOf(" "))
                            line = line.Remove(0, ret.IPGateway.Length).Trim
                            ret.IPInterface = line.Substring(0, line.IndexOf(" "))
                        End If
                        line = ""
                    End If
                Next
                Exit Do
            Catch eIO As IOException

            End Try
        Loop
        P.Dispose()

        Return ret

    End Function

    Public Function AddRoute(ByVal rRoute As Route) As Boolean
        Dim ret As Boolean
        Dim psi As New ProcessStartInfo
        Dim P, p0 As Process

        'only pass valid addresses on to route.exe
        Dim checkAddress As IPAddress = Nothing
        ' Destination and gateway must parse as IP addresses before going onto the route command
        ' line; IPInterface is not checked.
        If Not IPAddress.TryParse(rRoute.IPDestination, checkAddress) Or Not IPAddress.TryParse(rRoute.IPGateway, checkAddress) Then Return False

        '***** add route ***************************************
        psi.FileName = Environment.SystemDirectory & "\route.exe"
        psi.Arguments = "ADD " & rRoute.IPDestination & " MASK 255.255.255.255 " & rRoute.IPGateway & " METRIC " & rRoute.Metric
        psi.WorkingDirectory = ""
        psi.WindowStyle = ProcessWindowStyle.Hidden

        p0 = Process.Start(psi)
        ' Waiting for route.exe to exit means the table printed below already reflects the
        ' addition.
        p0.WaitForExit()
        p0.Dispose()
        '***** end add route ***************************************

        Dim sReturn As String = Nothing

        '***** start check route *******************************
        Dim sPath As String = Application.StartupPath & "\routePrint.txt"
        If File.Exists(sPath) = True Then File.Delete(sPath)
        psi.FileName = Environment.GetEnvironmentVariable("COMSPEC")
        psi.Arguments = "/c route print > """ & sPath & """"
        psi.WorkingDirectory = ""
        psi.WindowStyle = ProcessWindowStyle.Hidden

        P = Process.Start(psi)
        Do Until File.Exists(sPath) = True
            ' Wait...
        Loop

        Do
            Try
                Dim oReader As New StreamReader(sPath)
                sReturn = oReader.ReadToEnd
                oReader.Close()
                ' Success means some printed row contains the destination, interface and gateway
                ' text as substrings.
                ret = False
                Dim sArray() As String = sReturn.Split(vbNewLine)
                For i As Integer = 0 To UBound(sArray)
                    sArray(i) = sArray(i).Replace(ControlChars.Lf, "").Replace(ControlChars.Tab, "").Replace(vbCrLf, "").Trim(" ")
                    If sArray(i).Contains(rRoute.IPDestination) And sArray(i).Contains(rRoute.IPInterface) And sArray(i).Contains(rRoute.IPGateway) Then
                        ret = True
                    End If
                Next
                Exit Do
            Catch eIO As IOException

            End Try
        Loop
        P.Dispose()
        Return ret
    End Function

    Public Function DeleteRoute(ByVal rRoute As Route) As Boolean
        Dim ret As Boolean
        Dim psi As New ProcessStartInfo
        Dim P, p0 As Process

        'only pass a valid address on to route.exe
        Dim checkAddress As IPAddress = Nothing
        If Not IPAddress.TryParse(rRoute.IPDestination, checkAddress) Then Return False

        psi.FileName = Environment.SystemDirectory & "\route.exe"
        ' Only the destination is given to route.exe; gateway and interface serve just the check
        ' below.
        psi.Arguments = "DELETE " & rRoute.IPDestination
        psi.WorkingDirectory = ""
        psi.WindowStyle = ProcessWindowStyle.Hidden

        p0 = Process.Start(psi)
        p0.WaitForExit()
        p0.Dispose()

        Dim sReturn As String = Nothing

        '***** start check route *******************************
        Dim sPath As String = Application.StartupPath & "\routePrint.txt"
        If File.Exists(sPath) = True Then File.Delete(sPath)
        psi.FileName = Environment.GetEnvironmentVariable("COMSPEC")
        psi.Arguments = "/c route print > """ & sPath & """"
        psi.WorkingDirectory = ""
        psi.WindowStyle = ProcessWindowStyle.Hidden

        P = Process.Start(psi)
        Do Until File.Exists(sPath) = True
            ' Wait...
        Loop

        Do
            Try
                Dim oReader As New StreamReader(sPath)
                sReturn = oReader.ReadToEnd
                oReader.Close()
                ' Inverse of AddRoute's check: success is assumed, then withdrawn if any row still
                ' contains the destination, interface and gateway text.
                ret = True
                Dim sArray() As String = sReturn.Split(vbNewLine)
                For i As Integer = 0 To UBound(sArray)
                    sArray(i) = sArray(i).Replace(ControlChars.Lf, "").Replace(ControlChars.Tab, "").Replace(vbCrLf, "").Trim(" ")
                    If sArray(i).Contains(rRoute.IPDestination) And sArray(i).Contains(rRoute.IPInterface) And sArray(i).Contains(rRoute.IPGateway) Then
                        ret = False
                    End If
                Next
                Exit Do
            Catch eIO As IOException

            End Try
        Loop
        P.Dispose()
        Return ret
    End Function

End Class
