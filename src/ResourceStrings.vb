' Stand-in for the add-on's hidden string and type tables: it answers a placeholder made from the
' number alone and decodes nothing.
Namespace ResourceStrings

    Public NotInheritable Class StringLookup

        ''' <summary>
        ''' The same number always gives the same text, and two numbers two texts.
        ''' </summary>
        Public Shared Function GetString(id As Integer) As String
            Return "#" & id.ToString()
        End Function

    End Class

End Namespace

Namespace Global.App.Reflection

    Public NotInheritable Class ModuleResolver

        ''' <summary>
        ''' Every number answers the neutral type Object.
        ''' </summary>
        Public Shared Function GetRuntimeTypeHandle(id As Integer) As RuntimeTypeHandle
            Return GetType(Object).TypeHandle
        End Function

    End Class

End Namespace
