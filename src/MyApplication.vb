Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The add-in's own assembly. ApplicationBase.Info describes the entry assembly, which is the host's
        ''' program when a managed host loads the add-in; Solid Edge has none, and falls back to the add-in.
        ''' </summary>
        Public Shadows ReadOnly Property Info As New ApplicationServices.AssemblyInfo(GetType(MyApplication).Assembly)

    End Class

End Namespace
