' Stands in for the licence check pocketWorks.dev.License. There is no licence server, so it always refuses:
' REGISTERED is always False and Register returns False for every key.

Namespace pocketWorks.dev

    Public Class License

        Public Sub New(vendor As String, product As String, keyData As Object)
        End Sub

        Public ReadOnly Property REGISTERED As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property OWNER_NAME As String
            Get
                Return Environment.UserName
            End Get
        End Property

        Public Function Register(key As String) As Boolean
            Return False
        End Function

        ' Nothing is registered, so there is nothing to clear.
        Public Sub UnRegister()
        End Sub

    End Class

End Namespace
