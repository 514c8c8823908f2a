' Stands in for FarPoint Spread for Windows Forms (FarPoint.Win.Spread): the spreadsheet control that
' the mapping forms hold, showing its active sheet in a Windows Forms DataGridView.
Imports System.ComponentModel

Public Enum ScrollBarPolicy
    AsNeeded
    Always
    Never
End Enum

Public Enum CellHorizontalAlignment
    General
    Left
    Center
    Right
End Enum

Public Delegate Sub EditorNotifyEventHandler(sender As Object, e As EditorNotifyEventArgs)

''' <summary>
''' The cell whose editor raised the event.
''' </summary>
Public Class EditorNotifyEventArgs
    Inherits EventArgs

    Public ReadOnly Property Row As Integer
    Public ReadOnly Property Column As Integer

    Public Sub New(row As Integer, column As Integer)
        Me.Row = row
        Me.Column = column
    End Sub
End Class

''' <summary>
''' Shows the active sheet's grid. ComboCloseUp is raised when the user closes the drop-down list of
''' a combo cell, once the chosen item is the cell's text.
''' </summary>
Public Class FpSpread
    Inherits UserControl
    Implements ISupportInitialize

    Public Event ComboCloseUp As EditorNotifyEventHandler

    Private m_objActiveSheet As SheetView

    Public ReadOnly Property Sheets As New SheetViewCollection(Me)
    Public Property HorizontalScrollBarPolicy As ScrollBarPolicy
    Public Property VerticalScrollBarPolicy As ScrollBarPolicy

    Public Property ActiveSheet As SheetView
        Get
            Return m_objActiveSheet
        End Get
        Set(value As SheetView)
            m_objActiveSheet = value
            Controls.Clear()
            If value Is Nothing Then Exit Property
            value.Grid.ScrollBars = If(HorizontalScrollBarPolicy = ScrollBarPolicy.Never, ScrollBars.None, ScrollBars.Horizontal) Or
                                    If(VerticalScrollBarPolicy = ScrollBarPolicy.Never, ScrollBars.None, ScrollBars.Vertical)
            Controls.Add(value.Grid)
        End Set
    End Property

    Friend Sub OnComboCloseUp(intRow As Integer, intColumn As Integer)
        RaiseEvent ComboCloseUp(Me, New EditorNotifyEventArgs(intRow, intColumn))
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    ''' <summary>
    ''' The designer sets the scroll-bar policies before and after adding the sheets, so they are
    ''' applied once initialisation ends.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
        ActiveSheet = m_objActiveSheet
    End Sub
End Class

''' <summary>
''' The first sheet added becomes the active sheet.
''' </summary>
Public Class SheetViewCollection
    Inherits System.Collections.ObjectModel.Collection(Of SheetView)

    Private ReadOnly m_objSpread As FpSpread

    Friend Sub New(objSpread As FpSpread)
        m_objSpread = objSpread
    End Sub

    Public Sub AddRange(sheets As SheetView())
        For Each objSheet As SheetView In sheets
            Add(objSheet)
        Next
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As SheetView)
        MyBase.InsertItem(index, item)
        item.Spread = m_objSpread
        If m_objSpread.ActiveSheet Is Nothing Then m_objSpread.ActiveSheet = item
    End Sub
End Class
