Imports System.Runtime.CompilerServices

Namespace [Interface].WICExtensions

    Public Module StringExtensions

        ''' <summary>
        ''' Compares two codes the way they are stored: surrounding spaces and case are ignored,
        ''' and Nothing equals "".
        ''' </summary>
        <Extension()>
        Public Function IsEqual(ByVal value As String, ByVal other As String) As Boolean
            Return String.Equals(If(value, "").Trim(), If(other, "").Trim(), StringComparison.OrdinalIgnoreCase)
        End Function

    End Module

End Namespace
