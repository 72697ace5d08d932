Imports System.DirectoryServices

Partial Public Class MailClass

    ''' <summary>
    ''' Returns four flags from the ACEs of one object that name the given trustee and carry the
    ''' requested permission: allowed, denied, allowed with flags &amp;H12, and denied with flags
    ''' &amp;H12.
    ''' </summary>
    Public Shared Function GetAcePermissionUserNT(ByVal User As String, ByVal lgUser As String, ByVal Permission As String) As Boolean()
        Dim ACL As Object, Ace As Object
        Dim objSecurityDescriptor As Object
        Dim Accion As String = "vacio"
        Dim adLDAP As New DirectoryEntry()
        Dim Permision As Object
        adLDAP.Username = Settings.adminLogon
        adLDAP.Password = Settings.adminPassword
        adLDAP.AuthenticationType = AuthenticationTypes.Secure Or AuthenticationTypes.Delegation
        Dim objObjectEntry As Object
        ' The array always has four elements. A flag is only ever set to True and never cleared,
        ' so one matching ACE is enough, and both allow and deny can come back True together.
        Dim AcePermission() As Boolean = New Boolean() {False, False, False, False}
        Dim GrupoAPertenece As List(Of String) = New List(Of String)

        ' Full control is matched with Contains, so any text holding "Control total" selects it.
        ' Every other name must match exactly, including the double spaces in the Logon and
        ' personal entries. An unknown name leaves Permision unset, so the mask check cannot match
        ' and only full-control ACEs can set flags.
        If Permission.Contains("Control total") Then
            Permision = &HF01FF
        ElseIf Permission = "Lectura" Then
            Permision = &H20014
        ElseIf Permission = "Escritura" Then
            Permision = &H28
        ElseIf Permission = "Crear todos los objetos hijo" Then
            Permision = &H1
        ElseIf Permission = "Eliminar todos los objetos hijo" Then
            Permision = &H2
        ElseIf Permission = "Permiso de autenticarse" Then
            ' &H100 is the extended-right bit. It only has meaning together with the GUID in
            ' Accion, which is checked against the ACE objectType further down.
            Permision = &H100
            Accion = "{68B1D179-0D15-4D4F-AB71-46152E79A7BC}"
        ElseIf Permission = "cambio Password" Then
            Permision = &H100
            Accion = "{AB721A53-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Recibir como" Then
            Permision = &H100
            Accion = "{AB721A56-1E2F-11D0-9819-00AA0040529B}"
        ElseIf Permission = "Reset password" Then
            Permision = &H100
            Accion = "{00299570-246D-11D0-A768-00AA006E0529}"
        ElseIf Permission = "Enviar como" Then
            Permision = &H100
            Accion = "{AB721A54-1E2F-11D0-9819-00AA0040529B}"
            ' Permiso de leer restricciones de la cuenta
        ElseIf Permission = "Lectura de restricciones de la cuenta" Then
            ' &H10 reads and &H20 writes a property set. The same GUID is used for both, so the
            ' mask alone tells a read from a write.
            Permision = &H10
            Accion = "{4C164200-20C0-11D0-A768-00AA006E0529}"
            'Permiso de escribir las cuentas de restricciones que puede tener el objeto
        ElseIf Permission = "Escritura de restricciones de la cuenta" Then
            Permision = &H20
            Accion = "{4C164200-20C0-11D0-A768-00AA006E0529}"
            ' Propiedad establecida de información General del objeto
        ElseIf Permission = "Lectura de información general" Then
            Permision = &H10
            'GUID del conjunto de permisos
            Accion = "{59BA2F42-79A2-11D0-9020-00C04FC2D3CF}"
        ElseIf Permission = "Escritura de información general" Then
            Permision = &H20
            Accion = "{59BA2F42-79A2-11D0-9020-00C04FC2D3CF}"
            'Permiso de lectura de los miembros de un grupo
        ElseIf Permission = "Lectura de miembros de grupo" Then
            Permision = &H10
            Accion = "{BC0AC240-79A9-11D0-9020-00C04FC2D4CF}"
            'permiso para escribir los miembros de un grupo
        ElseIf Permission = "Escritura de miembros de grupo" Then
            Permision = &H20
            Accion = "{BC0AC240-79A9-11D0-9020-00C04FC2D4CF}"
            'Permiso para leer la información de Logon de un grupo
        ElseIf Permission = "Lectura de información  de Logon" Then
            Permision = &H10
            Accion = "{5F202010-79A5-11D0-9020-00C04FC2D4CF}"
            'Permiso para escribir la información de Log en de un grupo
        ElseIf Permission = "Escritura de información  de Logon" Then
            Permision = &H20
            Accion = "{5F202010-79A5-11D0-9020-00C04FC2D4CF}"
            'Permiso para leer la información personal de un grupo
        ElseIf Permission = "Lectura de información  personal" Then
            Permision = &H10
            Accion = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
            'Permiso para escribir la información personal de un grupo
        ElseIf Permission = "Escritura de información  personal" Then
            Permision = &H20
            Accion = "{77B5B886-944A-11D1-AEBD-0000F80367C1}"
            'Permiso para leer las opciones de teléfono y correo de un grupo 
        ElseIf Permission = "Lectura de opciones de teléfono y correo" Then
            Permision = &H10
            Accion = "{E45795B2-9455-11D1-AEBD-0000F80367C1}"
            'Permiso para escribir las opciones de telefono y correo de un grupo
        ElseIf Permission = "Escritura de opciones de teléfono y correo" Then
            Permision = &H20
            Accion = "{E45795B2-9455-11D1-AEBD-0000F80367C1}"
        ElseIf Permission = "Lectura de información pública" Then
            Permision = &H10
            Accion = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
        ElseIf Permission = "Escritura de información pública" Then
            Permision = &H20
            Accion = "{E48D0154-BCF8-11D1-8702-00C04FB96050}"
            'Permiso para leer la información del acceso Remoto
        ElseIf Permission = "Lectura de información de acceso remoto" Then
            Permision = &H10
            Accion = "{037088F8-0AE1-11D2-B422-00A0C968F939}"
            'Permiso para escribir la información de acceso remoto
        ElseIf Permission = "Escritura de información de acceso remoto" Then
            Permision = &H20
            Accion = "{037088F8-0AE1-11D2-B422-00A0C968F939}"
            'Permiso para leer la información web
        ElseIf Permission = "Lectura de información Web" Then
            Permision = &H10
            Accion = "{E45795B3-9455-11D1-AEBD-0000F80367C1}"
            'Permiso para modificar la información web
        ElseIf Permission = "Escritura de información Web" Then
            Permision = &H20
            Accion = "{E45795B3-9455-11D1-AEBD-0000F80367C1}"
        End If
        ' lgUser is appended straight after the server name, so it must already be a distinguished
        ' name.
        adLDAP.Path = "LDAP://" & Settings.ldapServerName & "/" + lgUser
        objObjectEntry = adLDAP.NativeObject
        Try
            objSecurityDescriptor = objObjectEntry.Get("ntSecurityDescriptor")
        Catch ex As System.FormatException
            MsgBox("Error de formato al obtener los permisos sobre " + User + ex.Message)
        Catch ex As System.AccessViolationException
            MsgBox("Error al obtener los permisos, No tienes permisos para acceder a este dato " + ex.Message)
        Catch ex As System.ArgumentOutOfRangeException
            MsgBox("Error al obtener los permisos,Se ha intentado obtener un dato con un índice fuera de rango en el large integer " + ex.Message)
        Catch ex As System.OperationCanceledException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación cancelada en el large integer " + ex.Message)
        Catch ex As System.Data.OperationAbortedException
            MsgBox("Error al obtener los permisos,Se está intentando obtener un dato involucrado en una operación abortada en el large integer " + ex.Message)
        Catch ex As System.OutOfMemoryException
            MsgBox("Error al obtener los permisos,La memoria está totalmente ocupada " + ex.Message)
        Catch ex As System.FieldAccessException
            MsgBox("Error al obtener los permisos,  acceder a al ubicación física del dato en el large integer " + ex.Message)
        Catch ex As System.MissingFieldException
            MsgBox("Error al obtener los permisos, al acceder a al ubicación física del dato, no existe " + ex.Message)
        End Try
        If objSecurityDescriptor Is Nothing Then Return AcePermission
        ACL = objSecurityDescriptor.DiscretionaryAcl
        Ace = CreateObject("AccessControlEntry")
        ' Trustees are compared as plain strings. The value from GetTrustee must therefore match
        ' the trustee format the ACEs carry.
        Dim trustee As String = GetTrustee(User)
        ' Only ACEs with AceFlags of exactly &H1A are skipped. Any other combination is evaluated,
        ' including other inherited ones.
        For Each Ace In ACL
            'Verificar si está o no heredado
            If Not (Ace.AceFlags = &H1A) Then
                'VERIFICAR que el trustee sea el requerido y se esta revisando el trustee de la ACE
                If Ace.trustee = trustee Then
                    'si hay control total
                    If Ace.AccessMask = &HF01FF Then
                        'Validar si hay ACE de tipo ALLOW
                        If Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED Then
                            'VAlidar si el access mask es de tipo THIS OBJECT ONLY
                            AcePermission(0) = True
                            ' The comparison is to the exact value &H12, so an ACE with any extra
                            ' flag bit sets only the plain allow flag.
                            If Ace.AceFlags = &H12 Then AcePermission(2) = True
                        ElseIf Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED Then
                            AcePermission(1) = True
                            If Ace.AceFlags = &H12 Then AcePermission(3) = True
                        End If
                        'Si se busca algun permiso Extendido
                    ElseIf Not (Ace.AccessMask = &H4) Then
                        'Revisar si el permiso endiciado está en la ACE
                        If (Ace.AccessMask And Permision) Then
                            ' Validar si es control total ó Si el acecstipo es con permisos (extendidos) 
                            If Accion = "vacio" Then
                                ' A full-control request is only granted by an ACE whose mask is
                                ' exactly &HF01FF, which the branch above handles. A mask that
                                ' merely overlaps it is ignored here.
                                If Not (Permision = &HF01FF) Then
                                    ' El Permiso no es control total, Validar si hay ACE de tipo ALLOW
                                    If Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED Then
                                        'Es una ACE Allow con THIS OBJECT ONLY 
                                        AcePermission(0) = True
                                        'es una ACE Allow con This objectandcontainer (se sabe que son contenedores cuando el permiso es diferente de control total
                                        If Ace.AceFlags = &H12 Then AcePermission(2) = True
                                    ElseIf Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED Then
                                        AcePermission(1) = True
                                        If Ace.AceFlags = &H12 Then AcePermission(3) = True
                                    End If
                                End If
                            Else
                                ' For a request with a GUID, a plain allow or deny ACE counts
                                ' whenever its mask overlaps the requested bits, whatever the
                                ' GUID.
                                If Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED Then
                                    AcePermission(0) = True
                                    If Ace.AceFlags = &H12 Then AcePermission(2) = True
                                ElseIf Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED Then
                                    AcePermission(1) = True
                                    If Ace.AceFlags = &H12 Then AcePermission(3) = True
                                    'Ver si es una ACE con permisos extendidos
                                ElseIf Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_ALLOWED_OBJECT And Ace.objectType = Accion Then
                                    'el permiso es hecho para este objeto
                                    AcePermission(0) = True
                                    ' Object ACEs of type 5 or 6 count only when objectType equals
                                    ' Accion as a string, so braces and letter case must match.
                                    If Ace.AceFlags = &H12 Then AcePermission(2) = True
                                ElseIf Ace.AceType = ActiveDs.ADS_ACETYPE_ENUM.ADS_ACETYPE_ACCESS_DENIED_OBJECT And Ace.objectType = Accion Then
                                    AcePermission(1) = True
                                    If Ace.AceFlags = &H12 Then AcePermission(3) = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        ' The flags are returned whether or not any ACE for the trustee was found. All False means
        ' no matching entry.
        Return AcePermission
    End Function
End Class
