' Stand-in for Microsoft Excel (Microsoft.Office.Interop.Excel), a host program that can't be had here.
' It holds the workbook that the export writes: each sheet keeps the values and formulas of its cells,
' and the formatting calls are accepted. Applications made visible stay listed in
' Application.Ouvertes, as Excel would stay open with the unsaved workbook, until Quit.
Imports System.Collections.Generic

Namespace Global.Microsoft.Office.Interop.Excel

    Public Enum XlBordersIndex
        xlDiagonalDown = 5
        xlDiagonalUp = 6
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
    End Enum

    Public Enum XlHAlign
        xlHAlignCenter = -4108
        xlHAlignLeft = -4131
        xlHAlignRight = -4152
    End Enum

    Public Enum XlVAlign
        xlVAlignCenter = -4108
    End Enum

    Public Class Application
        Public Shared ReadOnly Ouvertes As New List(Of Application)
        Public ReadOnly Workbooks As New Workbooks
        Private _Visible As Boolean
        Public Property Visible As Boolean
            Get
                Return _Visible
            End Get
            Set(value As Boolean)
                _Visible = value
                If value AndAlso Not Ouvertes.Contains(Me) Then Ouvertes.Add(Me)
            End Set
        End Property
        Public Property DisplayAlerts As Boolean = True
        Public Sub Quit()
            Ouvertes.Remove(Me)
        End Sub
    End Class

    Public Class Workbooks
        Inherits List(Of Workbook)
        Public Overloads Function Add() As Workbook
            Dim Classeur As New Workbook
            MyBase.Add(Classeur)
            Return Classeur
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly Feuilles As New List(Of Worksheet) From {New Worksheet With {.Name = "Feuil1"}}
        ''' <summary>Index à partir de 1, comme dans Excel.</summary>
        Public ReadOnly Property Sheets(Index As Integer) As Worksheet
            Get
                Return Feuilles(Index - 1)
            End Get
        End Property
        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return Feuilles(0)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Public Name As String
        Public ReadOnly Valeurs As New Dictionary(Of String, Object)
        Public ReadOnly Shapes As New Shapes
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, "")
            End Get
        End Property
        Public ReadOnly Property Range(Adresse As String) As Range
            Get
                Return New Range(Me, Adresse)
            End Get
        End Property
        Public ReadOnly Property Columns(Adresse As String) As Range
            Get
                Return New Range(Me, Adresse)
            End Get
        End Property
        Public ReadOnly Property Rows(Ligne As Integer) As Range
            Get
                Return New Range(Me, Ligne & ":" & Ligne)
            End Get
        End Property
        ''' <summary>Adresse d'une cellule à la manière d'Excel : Cellule(3, 2) = "B3".</summary>
        Public Shared Function Adresse(Ligne As Integer, Colonne As Integer) As String
            Dim Lettres = ""
            Do While Colonne > 0
                Lettres = Chr(65 + (Colonne - 1) Mod 26) & Lettres
                Colonne = (Colonne - 1) \ 26
            Loop
            Return Lettres & Ligne
        End Function
    End Class

    Public Class Range
        Private ReadOnly Feuille As Worksheet
        Private ReadOnly Adresse As String
        Public ReadOnly Font As New Font
        Public ReadOnly Interior As New Interior
        Public HorizontalAlignment As Object
        Public VerticalAlignment As Object
        Public ColumnWidth As Object
        Public RowHeight As Object
        Public NumberFormat As Object
        Public WrapText As Object
        Private ReadOnly Bordures As New Dictionary(Of Integer, Border)

        Public Sub New(Feuille As Worksheet, Adresse As String)
            Me.Feuille = Feuille
            Me.Adresse = Adresse
        End Sub

        Default Public Property Item(Ligne As Integer, Colonne As Integer) As Object
            Get
                Return New Range(Feuille, Worksheet.Adresse(Ligne, Colonne))
            End Get
            Set(value As Object)
                Feuille.Valeurs(Worksheet.Adresse(Ligne, Colonne)) = value
            End Set
        End Property

        Public Property Value As Object
            Get
                Dim Valeur As Object = Nothing
                Feuille.Valeurs.TryGetValue(Adresse, Valeur)
                Return Valeur
            End Get
            Set(value As Object)
                ' The whole address string is stored as one key, so a multi-cell range such as
                ' "A1:C3" keeps a single entry, unlike Excel, which fills every cell of the range.
                Feuille.Valeurs(Adresse) = value
            End Set
        End Property

        ''' <summary>
        ''' Formula and Value share one stored entry, so reading Value after setting a formula gives
        ''' back the formula text, unlike Excel, which returns the computed result.
        ''' </summary>
        Public Property Formula As Object
            Get
                Return Value
            End Get
            Set(value As Object)
                Me.Value = value
            End Set
        End Property

        Public ReadOnly Property Borders(Index As Integer) As Border
            Get
                If Not Bordures.ContainsKey(Index) Then Bordures(Index) = New Border
                Return Bordures(Index)
            End Get
        End Property
    End Class

    Public Class Font
        Public Bold As Object
        Public Size As Object
    End Class

    Public Class Interior
        Public ColorIndex As Object
    End Class

    Public Class Border
        Public Weight As Object
    End Class

    Public Class Shapes
        Public ReadOnly Images As New List(Of String)
        ''' <summary>
        ''' Only the file path is recorded and nothing is returned, whereas Excel inserts the
        ''' picture at the given position and size and returns the new Shape.
        ''' </summary>
        Public Sub AddPicture(Fichier As String, LinkToFile As Boolean, SaveWithDocument As Boolean, Left As Single, Top As Single, Width As Single, Height As Single)
            Images.Add(Fichier)
        End Sub
    End Class

End Namespace
