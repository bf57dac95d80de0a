' Stand-in for the Crystal Reports engine: the members of CrystalDecisions.CrystalReports.Engine that
' the program calls. A report file is plain XML: <Report> holding <Table Name ServerName DatabaseName
' UserID/> elements and <Subreport> elements with tables of their own.
Imports System.Collections.Generic
Imports System.Data.Odbc
Imports System.Xml
Imports CrystalDecisions.Shared

Namespace Global.CrystalDecisions.CrystalReports.Engine

    Public Class ReportDocument
        Private doc As XmlDocument

        Public ReadOnly Property Database As New Database
        Public ReadOnly Property Subreports As New List(Of ReportDocument)

        Public Sub Load(ByVal filename As String)
            doc = New XmlDocument With {.PreserveWhitespace = True}
            doc.Load(filename)
            If doc.DocumentElement.Name <> "Report" Then Throw New XmlException("'" & filename & "' is not a report")
            Read(doc.DocumentElement)
        End Sub

        Private Sub Read(ByVal element As XmlElement)
            For Each t As XmlElement In element.SelectNodes("Table")
                Database.Tables.Add(New Table(t))
            Next
            For Each s As XmlElement In element.SelectNodes("Subreport")
                Dim subreport As New ReportDocument
                subreport.Read(s)
                Subreports.Add(subreport)
            Next
        End Sub

        ' Logs on to the data source of every table, here and in the subreports; a failed log-on throws.
        Public Sub VerifyDatabase()
            For Each t As Table In Database.Tables
                Dim ci As ConnectionInfo = t.LogOnInfo.ConnectionInfo
                Dim cs As New OdbcConnectionStringBuilder With {.Dsn = ci.ServerName}
                cs("UID") = ci.UserID
                cs("PWD") = ci.Password
                Using cn As New OdbcConnection(cs.ConnectionString)
                    cn.Open()
                End Using
            Next
            For Each s As ReportDocument In Subreports
                s.VerifyDatabase()
            Next
        End Sub

        Public Sub SaveAs(ByVal filename As String)
            doc.Save(filename)
        End Sub

        Public Sub Close()
            doc = Nothing
        End Sub

        Public Sub Dispose()
            Close()
        End Sub
    End Class

    Public Class Database
        Public ReadOnly Property Tables As New List(Of Table)
    End Class

    Public Class Table
        Private ReadOnly element As XmlElement
        Private connection As ConnectionInfo

        Friend Sub New(ByVal element As XmlElement)
            Me.element = element
            connection = New ConnectionInfo With {.ServerName = element.GetAttribute("ServerName"),
                .DatabaseName = element.GetAttribute("DatabaseName"), .UserID = element.GetAttribute("UserID"), .Password = ""}
        End Sub

        Public ReadOnly Property LogOnInfo As TableLogOnInfo
            Get
                Return New TableLogOnInfo With {.ConnectionInfo = connection}
            End Get
        End Property

        ' Applies the connection to the table; SaveAs writes all of it but the password.
        Public Sub ApplyLogOnInfo(ByVal info As TableLogOnInfo)
            connection = info.ConnectionInfo
            element.SetAttribute("ServerName", connection.ServerName)
            element.SetAttribute("DatabaseName", connection.DatabaseName)
            element.SetAttribute("UserID", connection.UserID)
        End Sub
    End Class

End Namespace
