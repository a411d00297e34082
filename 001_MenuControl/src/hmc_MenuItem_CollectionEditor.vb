''' <summary>
''' Holds an ordered list of hmc_MenuItems on top of CollectionBase, so every operation goes through
''' the inner List. Add returns the position the new item lands at, and Insert shifts later items up
''' by one. Remove deletes the item at a position and does nothing when the position is below zero
''' or above Count - 1, so a bad index never throws there. Item can be read or written three ways.
''' An Integer is used directly. A String is parsed with CInt, so "2" reaches the third item and
''' non-numeric text raises InvalidCastException. A Boolean goes through Convert.ToInt32. Each
''' getter casts the stored entry back to hmc_MenuItems.
''' </summary>
Public Class hmc_MenuItem_CollectionEditor
    Inherits Collections.CollectionBase

    Public Sub New()
        MyBase.New()
    End Sub
#Region "Add/Insert Function "
    Public Function Add(ByVal value As hmc_MenuItems) As Integer
        Return (MyBase.List.Add(value))
    End Function
    Public Sub Insert(ByVal index As Integer, ByVal value As hmc_MenuItems)
        MyBase.List.Insert(index, value)

    End Sub

#End Region

#Region "Remove Functions "
    Public Sub Remove(ByVal index As Integer, ByVal value As hmc_MenuItems)
        If index > Count - 1 Or index < 0 Then
        Else
            MyBase.List.RemoveAt(index)
        End If
    End Sub
#End Region

#Region "Check Collection For Existance of Index and/or Value"
    Public Function Contains(ByVal index As Integer, ByVal value As hmc_MenuItems) As Boolean
        Return MyBase.List.Contains(value)
    End Function
#End Region

#Region "Copy To New Collection Object "
    Public Sub CopyTo(ByVal Array As System.Array, ByVal index As Integer)
        MyBase.List.CopyTo(Array, index)
    End Sub
#End Region

#Region "Return Index or Number Of Items in Collection"
    Public Function IndexOf(ByVal index As Integer, ByVal value As hmc_MenuItems) As Integer
        Return MyBase.List.IndexOf(value)
    End Function

    Public Function GetCount() As Integer
        Return MyBase.List.Count()
    End Function

#End Region

#Region "Collection Item Property As Integer, String, or boolean"
    Default Public Property Item(ByVal index As Integer) As hmc_MenuItems
        Get
            Return (CType(MyBase.List.Item(index), hmc_MenuItems))
        End Get
        Set(ByVal value As hmc_MenuItems)
            MyBase.List.Item(index) = value
        End Set
    End Property
    Default Public Property Item(ByVal index As String) As hmc_MenuItems
        Get
            Return (CType(MyBase.List.Item(CInt(index)), hmc_MenuItems))
        End Get
        Set(ByVal value As hmc_MenuItems)
            MyBase.List.Item(CInt(index)) = value
        End Set
    End Property
    ''' <summary>
    ''' False reads the first item and True the second.
    ''' </summary>
    Default Public Property Item(ByVal index As Boolean) As hmc_MenuItems
        Get
            Return (CType(MyBase.List.Item(Convert.ToInt32(index)), hmc_MenuItems))
        End Get
        Set(ByVal value As hmc_MenuItems)
            MyBase.List.Item(Convert.ToInt32(index)) = value
        End Set
    End Property
#End Region

End Class
