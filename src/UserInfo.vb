''' <summary>
''' Mutable holder of public auto-implemented properties with no logic, validation or constructor,
''' so each String starts as Nothing, each Integer as 0 and each Boolean as False until a caller
''' sets it.
''' </summary>
Public Class UserInfo
    Public Property username As String
    Public Property password As String
    Public Property isActive As Boolean
    Public Property lockMessage As String
    ''' <summary>
    ''' Nothing here links LogInCount to LoggedIn or changes either value.
    ''' </summary>
    Public Property LogInCount As Integer
    Public Property LoggedIn As Integer
    Public Property TrialUser As Boolean
    Public Property TrialLogins As Integer
    Public Property companyID As String
    Public Property CompanyName As String
    Public Property CompanyContact As String
    Public Property CompanyContactEmail As String
    Public Property CompanyBankingInfo As String
    Public Property AccentColor As String
    Public Property LogoURL As String
    ''' <summary>
    ''' Width and height are Strings, so no number format or range is checked on assignment.
    ''' </summary>
    Public Property LogoWidth As String
    Public Property LogoHeight As String
    Public Property ItemCol1 As String
    Public Property ItemCol2 As String
    Public Property ItemCol3 As String
    Public Property ItemCol4 As String
    Public Property InvoiceTsCs As String

End Class
