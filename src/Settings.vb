Module Settings

    '' Datos de la cuenta de Administración del DC
    Public adminLogon As String = "CORP\administrator"
    Public adminPassword As String = ""
    '' LDAP 
    Public ldapServerName As String = "dc01.corp.example"
    '' Datos del Dominio donde se va a crear el Usuario
    Public userDNSDomain As String = "corp.example"
    ''' <summary>
    ''' Matches the prefix before the backslash in adminLogon.
    ''' </summary>
    Public userDomain As String = "CORP"
    ''' <summary>
    ''' Keep in step with userDNSDomain, one DC= part per label: corp.example gives
    ''' DC=corp,DC=example.
    ''' </summary>
    Public ADRoot As String = "DC=corp,DC=example"
    '' Datos de la cuenta de correo 
    Public ExternalAddressSufix As String = "company.example"


End Module
