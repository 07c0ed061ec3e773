''' <summary>
''' Wraps NameObjectCollectionBase as a string-keyed store where add and replace both call BaseSet,
''' so adding an existing key overwrites its value instead of duplicating it. containsKey and item
''' both use BaseGet, so a missing key returns Nothing, and a key stored with a Nothing value
''' reports as absent.
''' </summary>
Public Class clsGARRERIAHashList
    Inherits Specialized.NameObjectCollectionBase

    Public Sub add(ByVal key As String, ByVal value As Object)
        MyBase.BaseSet(key, value)
    End Sub

    Public Sub replace(ByVal key As String, ByVal value As Object)
        MyBase.BaseSet(key, value)
    End Sub

    Public Function values() As ICollection
        Return MyBase.BaseGetAllValues()
    End Function

    Public ReadOnly Property containsKey(ByVal key As String) As Boolean
        Get
            If (MyBase.BaseGet(key) IsNot Nothing) Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Default Public ReadOnly Property item(ByVal key As String) As Object
        Get
            Return MyBase.BaseGet(key)
        End Get
    End Property

    Public Shadows Sub Clear()

        MyBase.BaseClear()

    End Sub

End Class
