' Reads the gateway value from lan.xml in DataPath: the first child of the first child of the
' dhcpobj root element. Any failure, such as a missing file or element, is logged and returns
' Nothing.
Imports System.Xml

Module LocalDBAccess

    ''' <summary>
    ''' Folder of the program's data files, such as lan.xml: the program's own folder.
    ''' </summary>
    Public DataPath As String = Application.StartupPath

    Function GetDefaultGateway() As String
        Dim xmlLogNode As XmlNode
        Dim xmlSubNode As XmlNode
        Dim MyDoc As XmlDocument

        Try
            MyDoc = New XmlDocument
            ' Clearing the resolver stops the loader from fetching external DTDs or entities named
            ' in the file.
            MyDoc.XmlResolver = Nothing
            MyDoc.Load(DataPath & "\" & "lan.xml")
            xmlLogNode = MyDoc.SelectSingleNode("/dhcpobj")
            xmlSubNode = xmlLogNode.ChildNodes.Item(0)
            GetDefaultGateway = xmlSubNode.ChildNodes.Item(0).InnerText
        Catch ex As Exception
            AppendToErrorLog(ex.Message & Environment.NewLine & ex.StackTrace)
            Return Nothing
        End Try

    End Function

End Module
