Option Explicit On

' Stands in for COM's Marshal.ReleaseComObject, which Mono lacks. PanService.vb calls
' Runtime.InteropServices.Marshal.ReleaseComObject, and Visual Basic binds the first name Runtime
' to this global namespace before the System import, so those calls arrive here.
Namespace Runtime.InteropServices

    ''' <summary>
    ''' Counts the references that the stand-in GeoMedia hands out, as a COM wrapper counts them.
    ''' </summary>
    Public Class Marshal
        Private Shared ReadOnly mobjCounts As New Dictionary(Of Object, Integer)

        ''' <summary>
        ''' Takes one reference each time the stand-in hands an object out, and returns the object.
        ''' </summary>
        Friend Shared Function AddRef(ByVal objItem As Object) As Object
            Dim nCount As Integer
            If objItem IsNot Nothing Then
                mobjCounts.TryGetValue(objItem, nCount)
                mobjCounts(objItem) = nCount + 1
            End If
            Return objItem
        End Function

        ''' <summary>
        ''' Tells whether the object was released down to zero and not handed out since; a COM wrapper
        ''' is then cut from its object and can no longer be used.
        ''' </summary>
        Friend Shared Function IsSeparated(ByVal objItem As Object) As Boolean
            Dim nCount As Integer
            Return mobjCounts.TryGetValue(objItem, nCount) AndAlso nCount = 0
        End Function

        ''' <summary>
        ''' Lowers the count of a stand-in GeoMedia object by one, down to zero, and returns what is
        ''' left. Any other object goes on to System's Marshal, which throws here as it finds no COM.
        ''' </summary>
        Public Shared Function ReleaseComObject(ByVal objItem As Object) As Integer
            Dim nCount As Integer
            If objItem Is Nothing OrElse objItem.GetType().Assembly IsNot GetType(Marshal).Assembly Then
                Return System.Runtime.InteropServices.Marshal.ReleaseComObject(objItem)
            End If
            mobjCounts.TryGetValue(objItem, nCount)
            If nCount > 0 Then nCount -= 1
            mobjCounts(objItem) = nCount
            Return nCount
        End Function
    End Class

End Namespace
