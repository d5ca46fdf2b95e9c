Namespace My

    Partial Friend Class MyApplication

        Shared Sub Main()
            ProfileManagerEntry.Run()
        End Sub

    End Class
End Namespace
