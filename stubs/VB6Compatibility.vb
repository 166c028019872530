' Stand-in for the VB6 compatibility library, which is not to be had here: only CopyArray, as ClGear.vb calls it.

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module ArrayCopies

        ''' <summary>
        ''' A shallow copy of the array (the elements are shared), Nothing for Nothing.
        ''' </summary>
        Public Function CopyArray(ByVal source As Array) As Array
            If source Is Nothing Then Return Nothing
            Return CType(source.Clone(), Array)
        End Function

    End Module

End Namespace
