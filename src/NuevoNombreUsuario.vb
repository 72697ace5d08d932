''' <summary>
''' A dialog that edits a user account's name attributes (given name, surname, display name, login
''' name and full name) through UserClass and GenericClass. LoadUser must be called before the form
''' is shown, because the Load handler reads every field from the account named in Usuario. On
''' accept, the login name is changed first and Usuario is switched to the new name, so every later
''' write and the full-name rename find the account under that name. Each step shows its own error
''' and sets a flag, and the form closes only if no step flagged one.
''' </summary>
Public Class NuevoNombreUsuario

    ''' <summary>
    ''' Current login name of the edited account; every lookup, write and rename passes it, and it
    ''' is replaced right after a successful sAMAccountName change.
    ''' </summary>
    Private Usuario As String

    Friend Sub LoadUser(ByVal User As String)
        Usuario = User
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub NuevoNombreUsuario_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The cn value loaded here is read again on accept to tell whether the full name was
        ' actually changed.
        NameTextBox.Text = UserClass.GetUserProperty(Usuario, "givenName")
        SurNameTextBox.Text = UserClass.GetUserProperty(Usuario, "sn")
        FullNameTextBox.Text = UserClass.GetUserProperty(Usuario, "cn")
        DisplayNameTextBox.Text = UserClass.GetUserProperty(Usuario, "DisplayName")
        UserLogNameTextBox.Text = UserClass.GetUserProperty(Usuario, "sAMAccountName")
    End Sub

    Private Sub AcceptButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcceptButton.Click
        Dim error_ocurred As Boolean = False
        ' An empty login name is an error, but a login name equal to the current one only shows a
        ' notice without setting the flag, so the other fields are still saved and the form can
        ' close.
        If UserLogNameTextBox.Text = "" Then
            MsgBox("El nombre de Login del usuario debe tener algún valor")
            error_ocurred = True
        Else
            If UserLogNameTextBox.Text = Usuario Then
                MsgBox("El nombre de login que se le quiere signar al objeto es el mismo que ya tiene")
            Else
                If Not checkRejexUName(UserLogNameTextBox.Text) Then
                    MsgBox("El nombre de usuario incluye caracteres no permitidos, no puede contener \/[]:;|=,+*?<>@" & Chr(34))
                    error_ocurred = True
                Else
                    Try
                        UserClass.SetUserProperty(Usuario, "sAMAccountName", UserLogNameTextBox.Text)
                        ' Usuario must be updated between the two writes: the userPrincipalName
                        ' write locates the account by the new login name. The value is login &
                        ' "@" & Settings.userDNSDomain, so a login "jlopez" gives "jlopez@"
                        ' followed by that domain.
                        Usuario = UserLogNameTextBox.Text
                        UserClass.SetUserProperty(Usuario, "userPrincipalName", UserLogNameTextBox.Text + "@" + Settings.userDNSDomain)
                    Catch ex As Exception When UserLogNameTextBox.Text = ""
                        error_ocurred = True
                        MsgBox("Error al intentar asignar el nombre de login al usuario, no se le puede asignar un string vacío " + ex.Message)
                    Catch ex As Exception
                        error_ocurred = True
                        MsgBox("Error al intentar asignar el nombre de login al usuario " + ex.Message)
                    End Try
                End If
            End If
        End If

        ' For each optional attribute, an empty box clears the attribute instead of writing an
        ' empty string; a failure only sets the flag and does not stop the remaining steps.
        If NameTextBox.Text = "" Then
            Try
                UserClass.ClearUserProperty(Usuario, "givenName")
            Catch ex As Exception
                error_ocurred = True
                MsgBox("Error al intentar eliminar el nombre al usuario " + ex.Message)
            End Try
        Else
            Try
                UserClass.SetUserProperty(Usuario, "givenName", NameTextBox.Text)
            Catch ex As Exception
                error_ocurred = True
                MsgBox("Error al intentar asignar el nombre al usuario " + ex.Message)
            End Try
        End If

        If SurNameTextBox.Text = "" Then
            Try
                UserClass.ClearUserProperty(Usuario, "sn")
            Catch ex As Exception
                error_ocurred = True
                MsgBox("Error al intentar eliminar los apellidos al usuario " + ex.Message)
            End Try
        Else
            Try
                UserClass.SetUserProperty(Usuario, "sn", SurNameTextBox.Text)
            Catch ex As Exception
                error_ocurred = True
                MsgBox("Error al intentar asignar los apellidos al usuario " + ex.Message)
            End Try
        End If

        If DisplayNameTextBox.Text = "" Then
            Try
                UserClass.ClearUserProperty(Usuario, "DisplayName")
            Catch ex As Exception
                error_ocurred = True
                MsgBox("Error al intentar eliminar el nombre de Display al usuario " + ex.Message)
            End Try
        Else
            Try
                UserClass.SetUserProperty(Usuario, "DisplayName", DisplayNameTextBox.Text)
            Catch ex As Exception
                error_ocurred = True
                MsgBox("Error al intentar asignar el nombre de Display al usuario " + ex.Message)
            End Try
        End If

        ' The full name follows the same checks as the login name: empty is an error, unchanged
        ' only warns.
        If FullNameTextBox.Text = "" Then
            MsgBox("El FullName (nombre completo) debe tener algún valor")
            error_ocurred = True
        Else
            ' The current cn is read fresh here, using Usuario, which may already hold the new
            ' login name.
            If FullNameTextBox.Text = UserClass.GetUserProperty(Usuario, "cn") Then
                MsgBox("El FullName (nombre completo) que se quiere asignar al usuario es el mismo que ya tiene")
            Else
                If Not checkRejexUName(FullNameTextBox.Text) Then
                    MsgBox("El nombre de usuario incluye caracteres no permitidos, no puede contener \/[]:;|=,+*?<>@" & Chr(34))
                    error_ocurred = True
                Else
                    Try
                        ' The full name goes through GenericClass.Rename rather than
                        ' SetUserProperty, and it runs after all the attribute writes.
                        GenericClass.Rename(Usuario, FullNameTextBox.Text, "User")
                    Catch ex As Exception When FullNameTextBox.Text = ""
                        error_ocurred = True
                        MsgBox("Error al intentar asignar el nombre completo al usuario, no se le puede asignar un string vacío " + ex.Message)
                    Catch ex As Exception
                        error_ocurred = True
                        MsgBox("Error al intentar asignar el nombre completo al usuario " + ex.Message)
                    End Try
                End If
            End If
        End If

        ' Earlier successful writes are not undone when a later step fails; the form stays open
        ' with those changes already applied.
        If Not error_ocurred Then
            Me.Close()
        End If
    End Sub

    Private Function checkRejexUName(ByVal strFindin As String) As Boolean
        Dim objRegExp As System.Text.RegularExpressions.Regex
        ' Anchored pattern of one or more characters, none of them from the excluded set (Chr(34)
        ' adds the double quote), so "ana.lopez" matches, "ana@lopez" does not, and an empty
        ' string fails too.
        objRegExp = New System.Text.RegularExpressions.Regex("^([^\\/\[\]:;\|=,\+\*\?<>@" & Chr(34) & "])+$")
        If objRegExp.IsMatch(strFindin) Then
            Return True
        Else
            Return False
        End If
    End Function


End Class
