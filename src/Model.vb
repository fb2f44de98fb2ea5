Namespace Polst.Model

    ''' <summary>A user of the registry. Role is "admin" for an administrator.</summary>
    Public Class User
        Public Property FullName As String
        Public Property Role As String
    End Class

    ''' <summary>A user with the id of their account, the userid of the users table.</summary>
    Public Class AspnetUser
        Inherits User

        Public Property UserID As Guid
    End Class

    ''' <summary>
    ''' The filters of the last search or report, kept in the session so that the form view's back
    ''' link can return to them.
    ''' </summary>
    Public Class AdvancedSearchItem
        Public Property BackButtonText As String
        Public Property NavigateBackURL As String
        Public Property ReportDaysToGet As Integer
        Public Property ReportUserIDToGet As String
        Public Property PolstFormsFormStatusValue As Integer
    End Class

    Public Class Participant
        Public Property ParticipantID As Integer
        Public Property RegistryID As String
        Public Property FirstName As String
        Public Property LastName As String
    End Class

    Public Class POLSTForm

        ''' <summary>The rformstatusid values of the rformstatus table.</summary>
        Public Enum Registry_Form_Status
            Created = 1
            Active = 2
        End Enum
    End Class

    ''' <summary>What a registry search asked for, and in SearchResults the participants it found.</summary>
    Public Class SearchHistoryItem
        Public Property FirstName As String
        Public Property LastName As String
        Public Property MiddleName As String
        Public Property RegistryID As String
        Public Property BirthDay As String
        Public Property BirthMonth As String
        Public Property BirthYear As String
        Public Property ApproxAge As String
        Public Property GenderID As String
        Public Property SSN As String
        Public Property Address As String
        Public Property City As String
        Public Property County As String
        Public Property State As String
        Public Property Zip As String
        Public Property SearchResults As DataSet
    End Class

End Namespace
