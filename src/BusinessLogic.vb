Imports System.Configuration
Imports System.Net.Configuration
Imports System.Net.Mail
Imports System.Web
Imports Npgsql
Imports Polst.Model

Namespace Polst.BusinessLogic

    ''' <summary>The registry database, named by the "Polst" connection string of web.config.</summary>
    Friend Module Database

        ''' <summary>Runs a query whose values are passed, in order, as its parameters @p0, @p1, ...</summary>
        Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Using connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("Polst").ConnectionString)
                Dim command As New NpgsqlCommand(sql, connection)
                For i As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("p" & i, values(i))
                Next
                Dim table As New DataTable
                Call New NpgsqlDataAdapter(command).Fill(table)
                Return table
            End Using
        End Function
    End Module

    Public Class UserProvider

        ''' <summary>Every user, by full name: userid, fullname, username and role.</summary>
        Public Function GetAllUsers() As DataTable
            Return GetTable("SELECT userid, fullname, username, role FROM users ORDER BY fullname")
        End Function
    End Class

    Public Class ParticipantProvider

        Public Function GetParticipant(ByVal participantID As Integer) As Participant
            Dim row As DataRow = GetTable("SELECT registryid, firstname, lastname FROM participant WHERE participantid = @p0", participantID).Rows(0)
            Return New Participant With {.ParticipantID = participantID, .RegistryID = row("registryid"), .FirstName = row("firstname"), .LastName = row("lastname")}
        End Function
    End Class

    Public Class PolstFormProvider

        ''' <summary>The statuses a form can have: rformstatusid and rformstatus.</summary>
        Public Function GetRegistryFormStatusList() As DataTable
            Return GetTable("SELECT rformstatusid, rformstatus FROM rformstatus ORDER BY rformstatusid")
        End Function
    End Class

    Public Class ErrorHandler

        ''' <summary>
        ''' Mails the error to the ErrorEmailTo address of web.config, through its SMTP settings. The
        ''' delivery method and pickup folder are read here, as Mono's SmtpClient does not read them.
        ''' </summary>
        Public Sub SendErrorEmail(ByVal ex As Exception)
            Dim message As New MailMessage
            message.To.Add(ConfigurationManager.AppSettings("ErrorEmailTo"))
            message.Subject = "Error: " & ex.Message
            message.Body = HttpContext.Current.Request.Url.ToString() & vbCrLf & ex.ToString()
            Dim settings As SmtpSection = ConfigurationManager.GetSection("system.net/mailSettings/smtp")
            Using client As New SmtpClient With {.DeliveryMethod = settings.DeliveryMethod,
                                                 .PickupDirectoryLocation = settings.SpecifiedPickupDirectory.PickupDirectoryLocation}
                client.Send(message)
            End Using
        End Sub
    End Class

End Namespace

Namespace Polst.BusinessLogic.Pages

    ''' <summary>What the pages keep in the ASP.NET session.</summary>
    Public Class SessionVars

        Public Shared Property CurrentUser As User
            Get
                Return HttpContext.Current.Session("CurrentUser")
            End Get
            Set(ByVal value As User)
                HttpContext.Current.Session("CurrentUser") = value
            End Set
        End Property

        Public Shared Property LastAdvancedSearch As AdvancedSearchItem
            Get
                Return HttpContext.Current.Session("LastAdvancedSearch")
            End Get
            Set(ByVal value As AdvancedSearchItem)
                HttpContext.Current.Session("LastAdvancedSearch") = value
            End Set
        End Property
    End Class

End Namespace
