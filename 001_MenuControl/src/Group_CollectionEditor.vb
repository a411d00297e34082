''' <summary>
''' A typed list of entries built on CollectionBase. Every member reads or writes the inner
''' List, so CollectionBase's own checks and events also apply.
''' </summary>
Public Class Group_CollectionEditor
    Inherits System.Collections.CollectionBase
#Region " Methods to Implement "

    ''' <summary>
    ''' Returns the position of the new entry, for example 0 for the first Add.
    ''' </summary>
    Public Overloads Function Add(ByVal value As GroupMenuItems) As Integer
        ' Adds a menuItem object to the collection

        Return List.Add(value)

    End Function

    ''' <summary>
    ''' The index may be from 0 to Count. Count appends to the end.
    ''' </summary>
    Public Overloads Sub Insert(ByVal index As Integer, ByVal value As GroupMenuItems)
        ' Inserts a menuItem object at a specific position in the collection

        List.Insert(index, value)

    End Sub

    ''' <summary>
    ''' An index outside 0 to Count-1 does nothing and raises no error. Only the index chooses
    ''' what is removed.
    ''' </summary>
    Public Overloads Sub Remove(ByVal index As Integer, ByVal value As GroupMenuItems)
        ' Removes the menuItem object at a specific index from the collection

        If (index > Count - 1 Or index < 0) Then

        Else

            List.RemoveAt(index)
        End If


    End Sub

    Public Overloads Function Contains(ByVal index As Integer, ByVal value As GroupMenuItems) As Boolean
        ' Determines whether a specified menuItem value is in the collection.

        Return List.Contains(value)

    End Function

    Public Overloads Sub CopyTo(ByVal Array As Array, ByVal index As Integer)
        ' Copies the elements of the collection to an array of type MenuItem, 

        ' starting at the specified index of the target array. 

        List.CopyTo(Array, index)

    End Sub
    Public Overloads Function IndexOf(ByVal index As Integer, ByVal value As GroupMenuItems) As Integer
        ' Returns the index of a specified menuItem object in the collection. 

        Return List.IndexOf(value)

    End Function

    ''' <summary>
    ''' Gives the same result as Count.
    ''' </summary>
    Public Overloads Function GetCount() As Integer
        ' Returns the number of elements in the collection.

        Return List.Count

    End Function


#Region " Shortcut Properties "

    Default Public Property Item(ByVal index As Integer) As GroupMenuItems

        Get

            Return CType(List(index), GroupMenuItems)

        End Get
        Set(ByVal Value As GroupMenuItems)

            List(index) = Value

        End Set

    End Property

    ''' <summary>
    ''' The string must hold a number, such as "2". It is a position, not a lookup by Name.
    ''' </summary>
    Default Public Property Item(ByVal index As String) As GroupMenuItems

        Get

            Return CType(List(CInt(index)), GroupMenuItems)

        End Get
        Set(ByVal Value As GroupMenuItems)

            List(CInt(index)) = Value

        End Set

    End Property

    ''' <summary>
    ''' False selects position 0.
    ''' </summary>
    Default Public Property Item(ByVal index As Boolean) As GroupMenuItems

        Get

            Return CType(List(Convert.ToInt32(index)), GroupMenuItems)

        End Get
        Set(ByVal Value As GroupMenuItems)

            List(Convert.ToInt32(index)) = Value

        End Set

    End Property

#End Region

#End Region

End Class
