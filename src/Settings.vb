Module Settings

    '' Datos de la cuenta de Administración del DC
    Public adminLogon As String = "CORP\administrator".ToCharArray
    Public adminPassword As String = ""
    '' LDAP 
    Public ldapServerName As String = "dc01.corp.example".ToCharArray
    '' Datos del Dominio donde se va a crear el Usuario
    Public userDNSDomain As String = "corp.example".ToCharArray
    ''' <summary>
    ''' Matches the prefix before the backslash in adminLogon.
    ''' </summary>
    Public userDomain As String = "CORP".ToCharArray
    ''' <summary>
    ''' Keep in step with userDNSDomain, one DC= part per label: corp.example gives
    ''' DC=corp,DC=example.
    ''' </summary>
    Public ADRoot As String = "DC=corp,DC=example".ToCharArray
    '' Datos de la cuenta de correo 
    Public ExternalAddressSufix As String = "company.example".ToCharArray


End Module
