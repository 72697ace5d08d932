Public Class TreeTests

    Private Const Empresa As String = "OU=Empresa,DC=corp,DC=example"

    ' J7 Unlock: the row action unlocks a locked user.
    Public Sub UnlockRowActionUnlocksTheUser()
        Holds(UserClass.isUserlocked("mruiz"), "seed user locked")
        Ui.OnShown(Of Arbol)(Sub(a)
                                 Ui.Container(a, Empresa)
                                 Ui.RowMenu(a, "Marta Ruiz", "Desbloquear")
                                 a.Close()
                             End Sub)
        Ui.Open(0)
        Holds(Not UserClass.isUserlocked("mruiz"), "user unlocked")
    End Sub

End Class
