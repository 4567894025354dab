' Menu handlers collect the database keys of the stamps selected in a list box and pass them to
' worker routines. Inside one OLE DB transaction, those workers set each Timbres row's NbTbrTotal
' to 1, its NbOblitere to 0 or 1, and the sixth character of its Utilisateur3 to a matching code.
' Handlers for the main list Liste_Timbres then rerun Select_Année and Bouton_C_Click and reselect
' the same stamps by key. Handlers for the second menu work on the list named by
' Liste_Sélectionnée and only rerun that list's SelectedIndexChanged. The workers share
' BddTimbres, RequeteBddTimbres and Champ: each needs BddTimbres open on entry, disposes it
' through Using, and leaves a newly opened connection in its place.
Option Explicit On
Option Infer Off
Imports System.Data.OleDb
Partial Public Class Collector
    Inherits Form

    ''' <summary>
    ''' Both per-year menu handlers set this to 0 before calling their worker; nothing else in this
    ''' file reads it.
    ''' </summary>
    Public Catal_Collec As Object
#Region "TIMBRES NEUFS"
    ''' <summary>
    ''' Main-list command. It gathers the selected keys, updates them through Menu_Neuf, then
    ''' rebuilds the view and restores the user's selection.
    ''' </summary>
    Private Sub ToolStripMenu_Neuf_Click(sender As Object, e As EventArgs) Handles ToolStripMenu_Neuf.Click
        Dim i As Integer
        ' With no selection the bounds are 0 To -1, which gives an empty array; every loop below
        ' is then skipped and Menu_Neuf commits an empty transaction.
        Dim Selection(0 To Liste_Timbres.SelectedItems.Count - 1) As Object
        Dim DimTbl As Object = Liste_Timbres.SelectedItems.Count - 1

        Me.Cursor = Cursors.WaitCursor
        EntréeRecherche = True
        AlbumsModif = True
        For i = 0 To DimTbl
            ' Clés_Liste_Timbres is indexed by list position, so each selected row is turned into
            ' its database key before the lists are refreshed and positions change.
            Selection(i) = Clés_Liste_Timbres(Liste_Timbres.SelectedIndices.Item(i))
        Next
        Menu_Neuf(Selection, DimTbl)
        ' Bouton is set to "Modifier" before Select_Année and Bouton_C_Click run, so those
        ' routines see it while they redo the display.
        Me.Bouton = "Modifier"
        Select_Année()
        Bouton_C_Click(Nothing, Nothing)
        ' SelMultiple stays raised while several indices are assigned. The selection-changed
        ' handler is then called once explicitly, after the flag is lowered.
        Me.SelMultiple = True
        For i = CInt(DimTbl) To 0 Step -1
            ' Each stamp is found again by its key in ListBox_Clés_Timbres instead of reusing its
            ' old position, because the refresh above may have reordered the list.
            Me.Liste_Timbres.SelectedIndex = Me.ListBox_Clés_Timbres.Items.IndexOf(Selection(i))
        Next i
        Me.SelMultiple = False
        ' Runs the detail update once for the final selection.
        Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)
        Me.Panel_Images.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ToolStripMenu_Neuf2_Click(sender As Object, e As EventArgs) Handles ToolStripMenu_Neuf2.Click
        Dim i As Integer
        Dim DimTbl As Object

        EntréeRecherche = True
        AlbumsModif = True
        ' "C", "M" and "D" pick Liste_Timbres2, ListBox_Mancoliste or ListBox_Dispoliste, each
        ' with its own key array. Any other value updates nothing. Only that list's
        ' SelectedIndexChanged is rerun: there is no year refresh or reselection here.
        Select Case Liste_Sélectionnée
            Case "C"
                Dim Selection(0 To Liste_Timbres2.SelectedItems.Count - 1) As Object
                DimTbl = Liste_Timbres2.SelectedItems.Count - 1
                For i = 0 To DimTbl
                    Selection(i) = Clés_Liste_Timbres2(Liste_Timbres2.SelectedIndices.Item(i))
                Next i
                Menu_Neuf(Selection, DimTbl)
                Liste_Timbres2_SelectedIndexChanged(Nothing, Nothing)
            Case "M"
                Dim Selection(0 To ListBox_Mancoliste.SelectedItems.Count - 1) As Object
                DimTbl = ListBox_Mancoliste.SelectedItems.Count - 1
                For i = 0 To DimTbl
                    Selection(i) = Clés_Liste_Mancoliste(ListBox_Mancoliste.SelectedIndices.Item(i))
                Next i
                Menu_Neuf(Selection, DimTbl)
                ListBox_Mancoliste_SelectedIndexChanged(Nothing, Nothing)
            Case "D"
                Dim Selection(0 To ListBox_Dispoliste.SelectedItems.Count - 1) As Object
                DimTbl = ListBox_Dispoliste.SelectedItems.Count - 1
                For i = 0 To DimTbl
                    Selection(i) = Clés_Liste_Dispoliste(ListBox_Dispoliste.SelectedIndices.Item(i))
                Next i
                Menu_Neuf(Selection, DimTbl)
                ListBox_Dispoliste_SelectedIndexChanged(Nothing, Nothing)
        End Select
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub Menu_Neuf(ByRef ClésConcernés As Object, ByVal NbClé As Object)
        Dim j As Integer
        Dim champutilisateur As String

        ' Champ(7) and Champ(8) hold the totals written into the UPDATE text below, so for this
        ' routine NbTbrTotal becomes 1 and NbOblitere becomes 0.
        Me.Champ(7) = 1
        Me.Champ(8) = 0

        ' Using disposes BddTimbres at End Using even on success, which is why a new connection is
        ' created and opened after the block.
        Using BddTimbres
            Try
                ' BeginTransaction needs BddTimbres already open. The shared command has to be
                ' tied to this transaction or OLE DB rejects it.
                Me.ConnectBddTimbres = Me.BddTimbres.BeginTransaction
                RequeteBddTimbres.Connection = Me.BddTimbres
                RequeteBddTimbres.Transaction = Me.ConnectBddTimbres

                ' NbClé is the last index rather than a count, so keys 0 To NbClé are all
                ' processed; a value of -1 processes none.
                For j = 0 To CInt(NbClé)
                    RequeteBddTimbres.CommandText = "SELECT Utilisateur3 FROM Timbres WHERE Clef=?"
                    RequeteBddTimbres.Parameters.Clear()
                    RequeteBddTimbres.Parameters.AddWithValue("@Clef", ClésConcernés(j))
                    ' Read() is not checked. If the key has no row, GetValue fails and control
                    ' goes to Catch.
                    Dim LectureBdd As OleDbDataReader = RequeteBddTimbres.ExecuteReader
                    LectureBdd.Read()
                    champutilisateur = LectureBdd.GetValue(0).ToString
                    ' A null Utilisateur3 arrives as DBNull, whose ToString is an empty string, so
                    ' it takes this branch too. Any value of 5 characters or fewer is replaced,
                    ' because character 6 must exist for the Mid assignment.
                    If champutilisateur.Length <= 5 Then
                        champutilisateur = "XXXXQ0X"
                    End If
                    ' Mid as a statement overwrites one character in place. "XXXXQ0X" becomes
                    ' "XXXXQ2X", and a 6-character value "ABCDEF" becomes "ABCDE2".
                    Mid(champutilisateur, 6, 1) = "2"
                    ' The reader has to be closed before the same command and connection can run
                    ' the UPDATE.
                    LectureBdd.Close()
                    ' The totals are concatenated into the SQL: with Champ(7)=1 and Champ(8)=0 the
                    ' text reads "NbTbrTotal = 1, NbOblitere = 0".
                    RequeteBddTimbres.CommandText = "UPDATE Timbres SET Utilisateur3 = ?, NbTbrTotal = " & Champ(7) & ", NbOblitere = " & Me.Champ(8) & " WHERE Clef=?"
                    RequeteBddTimbres.Parameters.Clear()
                    ' OLE DB binds ? placeholders by position and ignores the names, so
                    ' Utilisateur3 must be added before Clef to match their order in the text.
                    RequeteBddTimbres.Parameters.AddWithValue("@Utilisateur3", champutilisateur)
                    RequeteBddTimbres.Parameters.AddWithValue("@Clef", ClésConcernés(j))
                    RequeteBddTimbres.ExecuteNonQuery()
                    RequeteBddTimbres.Parameters.Clear()
                Next j
                ' Commit is reached only if every key succeeded, so the selected rows change
                ' together or not at all.
                Me.ConnectBddTimbres.Commit()
                Me.BddTimbres.Close()
            Catch ex As Exception
                ' Closing without Commit rolls back the pending transaction, so one failing key
                ' leaves none of the selected stamps changed. A key with no row makes GetValue
                ' throw and also ends here. The exception message is shown and callers still
                ' refresh their lists.
                Me.BddTimbres.Close()
                MsgBox("Les timbres sélectionnés n'ont pas été modifiés." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Timbres neufs")
            End Try
        End Using
        ' Replaces the connection disposed by Using. Without this, the next worker's
        ' BeginTransaction would fail on a disposed object.
        Me.BddTimbres = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        Me.BddTimbres.Open()
    End Sub
#End Region

#Region "TIMBRES OBLITERES"
    ''' <summary>
    ''' Same flow as the mint command above, but it calls Menu_Oblitéré. DimTbl is typed Integer
    ''' here, so the reverse loop needs no conversion.
    ''' </summary>
    Private Sub ToolStripMenu_Oblitéré_Click(sender As Object, e As EventArgs) Handles ToolStripMenu_Oblitéré.Click
        Dim i As Integer
        Dim DimTbl As Integer
        DimTbl = Liste_Timbres.SelectedItems.Count - 1
        Dim Selection(0 To DimTbl) As Object
        Me.Cursor = Cursors.WaitCursor
        EntréeRecherche = True
        AlbumsModif = True
        For i = 0 To DimTbl
            Selection(i) = Clés_Liste_Timbres(Liste_Timbres.SelectedIndices.Item(i))
        Next
        Menu_Oblitéré(Selection, DimTbl)
        Me.Bouton = "Modifier"
        Select_Année()
        Bouton_C_Click(Nothing, Nothing)
        Me.SelMultiple = True
        ' Reselect in reverse order by key, exactly as the mint handler does.
        For i = DimTbl To 0 Step -1
            Me.Liste_Timbres.SelectedIndex = Me.ListBox_Clés_Timbres.Items.IndexOf(Selection(i))
        Next i
        Me.SelMultiple = False
        Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)
        Me.Panel_Images.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ToolStripMenu_Oblitéré2_Click(sender As Object, e As EventArgs) Handles ToolStripMenu_Oblitéré2.Click
        Dim i As Integer
        Dim DimTbl As Object

        EntréeRecherche = True
        AlbumsModif = True
        ' Same three-way dispatch on Liste_Sélectionnée as the second mint menu, ending with the
        ' chosen list's SelectedIndexChanged.
        Select Case Liste_Sélectionnée
            Case "C"
                Dim Selection(0 To Liste_Timbres2.SelectedItems.Count - 1) As Object
                DimTbl = Liste_Timbres2.SelectedItems.Count - 1
                For i = 0 To DimTbl
                    Selection(i) = Clés_Liste_Timbres2(Liste_Timbres2.SelectedIndices.Item(i))
                Next
                Menu_Oblitéré(Selection, DimTbl)
                Liste_Timbres2_SelectedIndexChanged(Nothing, Nothing)
            Case "M"
                Dim Selection(0 To ListBox_Mancoliste.SelectedItems.Count - 1) As Object
                DimTbl = ListBox_Mancoliste.SelectedItems.Count - 1
                For i = 0 To DimTbl
                    Selection(i) = Clés_Liste_Mancoliste(ListBox_Mancoliste.SelectedIndices.Item(i))
                Next i
                Menu_Oblitéré(Selection, DimTbl)
                ListBox_Mancoliste_SelectedIndexChanged(Nothing, Nothing)
            Case "D"
                Dim Selection(0 To ListBox_Dispoliste.SelectedItems.Count - 1) As Object
                DimTbl = ListBox_Dispoliste.SelectedItems.Count - 1
                For i = 0 To DimTbl
                    Selection(i) = Clés_Liste_Dispoliste(ListBox_Dispoliste.SelectedIndices.Item(i))
                Next i
                Menu_Oblitéré(Selection, DimTbl)
                ListBox_Dispoliste_SelectedIndexChanged(Nothing, Nothing)
        End Select
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub Menu_Oblitéré(ByRef ClésConcernés As Object, ByVal NbClé As Object)
        Dim j As Integer
        Dim champutilisateur As String

        ' Champ(8)=1 here, so the UPDATE writes NbTbrTotal = 1 and NbOblitere = 1.
        Me.Champ(7) = 1
        Me.Champ(8) = 1

        Using BddTimbres
            Try
                Me.ConnectBddTimbres = Me.BddTimbres.BeginTransaction
                RequeteBddTimbres.Connection = Me.BddTimbres
                RequeteBddTimbres.Transaction = Me.ConnectBddTimbres

                For j = 0 To CInt(NbClé)
                    RequeteBddTimbres.CommandText = "SELECT Utilisateur3 FROM Timbres WHERE Clef=?"
                    RequeteBddTimbres.Parameters.Clear()
                    RequeteBddTimbres.Parameters.AddWithValue("@Clef", ClésConcernés(j))
                    Dim LectureBdd As OleDbDataReader = RequeteBddTimbres.ExecuteReader
                    LectureBdd.Read()
                    champutilisateur = LectureBdd.GetValue(0).ToString
                    If champutilisateur.Length <= 5 Then
                        champutilisateur = "XXXXQ0X"
                    End If
                    ' The fallback value becomes "XXXXQ5X". Any longer value keeps its other
                    ' characters and only character 6 is set to "5".
                    Mid(champutilisateur, 6, 1) = "5"
                    LectureBdd.Close()
                    ' The SET order differs from Menu_Neuf, but Utilisateur3 is still the first ?
                    ' placeholder, so it must be bound before Clef.
                    RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = " & Champ(7) & ", NbOblitere = " & Me.Champ(8) & ", Utilisateur3 = ? WHERE Clef=?"
                    RequeteBddTimbres.Parameters.Clear()
                    RequeteBddTimbres.Parameters.AddWithValue("@Utilisateur3", champutilisateur)
                    RequeteBddTimbres.Parameters.AddWithValue("@Clef", ClésConcernés(j))
                    RequeteBddTimbres.ExecuteNonQuery()
                    RequeteBddTimbres.Parameters.Clear()
                Next j
                Me.ConnectBddTimbres.Commit()
                Me.BddTimbres.Close()
            Catch ex As Exception
                ' Rollback, error message and the later reopening of the connection behave as in
                ' Menu_Neuf.
                Me.BddTimbres.Close()
                MsgBox("Les timbres sélectionnés n'ont pas été modifiés." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Timbres oblitérés")
            End Try
        End Using
        ' A fresh open connection is stored so the next database routine starts from an open
        ' BddTimbres.
        Me.BddTimbres = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        Me.BddTimbres.Open()
    End Sub
#End Region

#Region "AJOUT TIMBRES NEUFS"
    ''' <summary>
    ''' Same collect, refresh and reselect sequence as the mint handler, but the keys are handed to
    ''' Menu_AjoutNeuf.
    ''' </summary>
    Private Sub ToolStripMenu_AjoutNeuf_Click(sender As Object, e As EventArgs) Handles ToolStripMenu_AjoutNeuf.Click
        Dim i As Integer
        Dim DimTbl As Integer
        DimTbl = Liste_Timbres.SelectedItems.Count - 1
        Dim Selection(0 To DimTbl) As Object
        Me.Cursor = Cursors.WaitCursor
        EntréeRecherche = True
        AlbumsModif = True
        For i = 0 To DimTbl
            Selection(i) = Clés_Liste_Timbres(Liste_Timbres.SelectedIndices.Item(i))
        Next
        Menu_AjoutNeuf(Selection, DimTbl)
        Me.Bouton = "Modifier"
        Select_Année()
        Bouton_C_Click(Nothing, Nothing)
        Me.SelMultiple = True
        For i = DimTbl To 0 Step -1
            Me.Liste_Timbres.SelectedIndex = Me.ListBox_Clés_Timbres.Items.IndexOf(Selection(i))
        Next i
        Me.SelMultiple = False
        Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)
        Me.Panel_Images.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ToolStripMenu_AjoutNeuf2_Click(sender As Object, e As EventArgs) Handles ToolStripMenu_AjoutNeuf2.Click
        Dim i As Integer
        Dim DimTbl As Integer

        EntréeRecherche = True
        AlbumsModif = True
        ' Here DimTbl is an Integer set before the "C" array is dimensioned, so both carry the
        ' same bound.
        Select Case Liste_Sélectionnée
            Case "C"
                DimTbl = Liste_Timbres2.SelectedItems.Count - 1
                Dim Selection(0 To DimTbl) As Object
                For i = 0 To DimTbl
                    Selection(i) = Clés_Liste_Timbres2(Liste_Timbres2.SelectedIndices.Item(i))
                Next
                Menu_AjoutNeuf(Selection, DimTbl)
                Liste_Timbres2_SelectedIndexChanged(Nothing, Nothing)
            Case "M"
                Dim Selection(0 To ListBox_Mancoliste.SelectedItems.Count - 1) As Object
                DimTbl = ListBox_Mancoliste.SelectedItems.Count - 1
                For i = 0 To DimTbl
                    Selection(i) = Clés_Liste_Mancoliste(ListBox_Mancoliste.SelectedIndices.Item(i))
                Next i
                Menu_AjoutNeuf(Selection, DimTbl)
                ListBox_Mancoliste_SelectedIndexChanged(Nothing, Nothing)
            Case "D"
                Dim Selection(0 To ListBox_Dispoliste.SelectedItems.Count - 1) As Object
                DimTbl = ListBox_Dispoliste.SelectedItems.Count - 1
                For i = 0 To DimTbl
                    Selection(i) = Clés_Liste_Dispoliste(ListBox_Dispoliste.SelectedIndices.Item(i))
                Next i
                Menu_AjoutNeuf(Selection, DimTbl)
                ListBox_Dispoliste_SelectedIndexChanged(Nothing, Nothing)
        End Select
    End Sub
#End Region

#Region "AJOUT TIMBRES OBLITERES"
    ''' <summary>
    ''' Same sequence as the other main-list commands, with Menu_AjoutOblitéré doing the update.
    ''' </summary>
    Private Sub ToolStripMenu_AjoutOblitéré_Click(sender As Object, e As EventArgs) Handles ToolStripMenu_AjoutOblitéré.Click
        Dim i As Integer
        Dim DimTbl As Integer
        DimTbl = Liste_Timbres.SelectedItems.Count - 1
        Dim Selection(0 To DimTbl) As Object
        Me.Cursor = Cursors.WaitCursor
        EntréeRecherche = True
        AlbumsModif = True
        For i = 0 To DimTbl
            Selection(i) = Clés_Liste_Timbres(Liste_Timbres.SelectedIndices.Item(i))
        Next
        Menu_AjoutOblitéré(Selection, DimTbl)
        Me.Bouton = "Modifier"
        Select_Année()
        Bouton_C_Click(Nothing, Nothing)
        Me.SelMultiple = True
        For i = DimTbl To 0 Step -1
            Me.Liste_Timbres.SelectedIndex = Me.ListBox_Clés_Timbres.Items.IndexOf(Selection(i))
        Next i
        Me.SelMultiple = False
        Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)
        Me.Panel_Images.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ToolStripMenu_AjoutOblitéré2_Click(sender As Object, e As EventArgs) Handles ToolStripMenu_AjoutOblitéré2.Click
        Dim i As Integer
        Dim DimTbl As Object

        EntréeRecherche = True
        AlbumsModif = True
        ' Dispatches on Liste_Sélectionnée like the other second-menu handlers and reruns only the
        ' chosen list's selection handler.
        Select Case Liste_Sélectionnée
            Case "C"
                Dim Selection(0 To Liste_Timbres2.SelectedItems.Count - 1) As Object
                DimTbl = Liste_Timbres2.SelectedItems.Count - 1
                For i = 0 To DimTbl
                    Selection(i) = Clés_Liste_Timbres2(Liste_Timbres2.SelectedIndices.Item(i))
                Next
                Menu_AjoutOblitéré(Selection, DimTbl)
                Liste_Timbres2_SelectedIndexChanged(Nothing, Nothing)
            Case "M"
                Dim Selection(0 To ListBox_Mancoliste.SelectedItems.Count - 1) As Object
                DimTbl = ListBox_Mancoliste.SelectedItems.Count - 1
                For i = 0 To DimTbl
                    Selection(i) = Clés_Liste_Mancoliste(ListBox_Mancoliste.SelectedIndices.Item(i))
                Next i
                Menu_AjoutOblitéré(Selection, DimTbl)
                ListBox_Mancoliste_SelectedIndexChanged(Nothing, Nothing)
            Case "D"
                Dim Selection(0 To ListBox_Dispoliste.SelectedItems.Count - 1) As Object
                DimTbl = ListBox_Dispoliste.SelectedItems.Count - 1
                For i = 0 To DimTbl
                    Selection(i) = Clés_Liste_Dispoliste(ListBox_Dispoliste.SelectedIndices.Item(i))
                Next i
                Menu_AjoutOblitéré(Selection, DimTbl)
                ListBox_Dispoliste_SelectedIndexChanged(Nothing, Nothing)
        End Select
    End Sub
#End Region

#Region "TIMBRES NEUFS PAR ANNEE"
    ''' <summary>
    ''' Per-year command: the worker updates every stamp listed for each selected year, then
    ''' Bouton_C_Click refreshes the view.
    ''' </summary>
    Private Sub ToolStripMenu_AnnéeNeuf_Click(sender As Object, e As EventArgs) Handles ToolStripMenu_AnnéeNeuf.Click
        EntréeRecherche = True
        AlbumsModif = True
        ' Reset before the worker runs; the worker itself does not read it.
        Me.Catal_Collec = 0
        Menu_AnnéeNeuf()
        Bouton_C_Click(Nothing, Nothing)
    End Sub
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub Menu_AnnéeNeuf()
        Dim champutilisateur As String
        Dim i As Integer

        ' The wait message and cursor are set up before the loop; only the cursor is restored at
        ' the end.
        Me.Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        Me.Cursor = Cursors.WaitCursor

        ' The selected years and their indices are copied first, because the loop below clears and
        ' changes the Liste_Années selection.
        Dim dimtbl As Object = Me.Liste_Années.SelectedItems.Count - 1
        Dim Sélect_Années(0 To dimtbl) As Object
        Dim IndexAnnées(0 To dimtbl) As Object
        Me.Liste_Années.SelectedItems.CopyTo(Sélect_Années, 0)
        Me.Liste_Années.SelectedIndices.CopyTo(IndexAnnées, 0)
        For i = 0 To CInt(dimtbl)
            ' SelMultipleAnnées is raised only around ClearSelected. Assigning SelectedIndex
            ' afterward selects just this one year.
            Me.SelMultipleAnnées = True
            Me.Liste_Années.ClearSelected()
            Me.SelMultipleAnnées = False
            Me.Liste_Années.SelectedIndex = IndexAnnées(i)

            ' Liste_Timbres is read right after the year is selected, so its item count decides
            ' how many keys are updated for that year. An empty list gives bounds 0 To -1 and no
            ' updates.
            Dim dimtbl2 As Object = Me.Liste_Timbres.Items.Count - 1
            Dim CléConcernés(0 To dimtbl2) As Object
            Dim Timbres(0 To Me.Liste_Timbres.Items.Count - 1) As Object
            Dim IndexListeTimbre(0 To dimtbl2) As Integer

            Me.Liste_Timbres.Items.CopyTo(Timbres, 0)
            Dim j As Integer
            For j = 0 To CInt(dimtbl2)
                IndexListeTimbre(j) = j
            Next
            Dim k As Integer
            ' IndexListeTimbre maps k to k, so CléConcernés(k) is simply the key at position k in
            ' ListBox_Clés_Timbres.
            For k = 0 To CInt(dimtbl2)
                CléConcernés(k) = Me.ListBox_Clés_Timbres.Items(IndexListeTimbre(k))
            Next
            ' Each year gets its own transaction: a failure rolls back only that year, and the
            ' loop continues with the next one.
            Using Me.BddTimbres
                Try
                    Me.ConnectBddTimbres = Me.BddTimbres.BeginTransaction
                    Me.RequeteBddTimbres.Connection = Me.BddTimbres
                    Me.RequeteBddTimbres.Transaction = Me.ConnectBddTimbres
                    ' Rows are updated only when exactly one of Choix_Pays and Choix_Lot is
                    ' non-empty. If both are empty or both are set, neither branch runs and an
                    ' empty transaction is committed.
                    If Me.Choix_Pays <> "" And Me.Choix_Lot = "" Then
                        Dim p As Integer
                        For p = 0 To UBound(CléConcernés)
                            Me.RequeteBddTimbres.CommandText = "SELECT Utilisateur3 FROM Timbres WHERE Clef=?"
                            Me.RequeteBddTimbres.Parameters.Clear()
                            Me.RequeteBddTimbres.Parameters.AddWithValue("@Clef", CléConcernés(p))
                            Dim LectureBdd As OleDbDataReader = Me.RequeteBddTimbres.ExecuteReader
                            LectureBdd.Read()
                            champutilisateur = LectureBdd.GetValue(0).ToString
                            LectureBdd.Close()
                            If champutilisateur.Length <= 5 Then
                                champutilisateur = "XXXXQ0X"
                            End If
                            ' Same rule as Menu_Neuf: short or null values become "XXXXQ2X",
                            ' longer ones get "2" at position 6, and the row is set to NbTbrTotal
                            ' 1 and NbOblitere 0.
                            Mid(champutilisateur, 6, 1) = "2"
                            Me.RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = 1, NbOblitere = 0, Utilisateur3 = ? WHERE Clef=?"
                            Me.RequeteBddTimbres.Parameters.Clear()
                            Me.RequeteBddTimbres.Parameters.AddWithValue("@Utilisateur3", champutilisateur)
                            Me.RequeteBddTimbres.Parameters.AddWithValue("@Clef", CléConcernés(p))
                            Me.RequeteBddTimbres.ExecuteNonQuery()
                            Me.RequeteBddTimbres.Parameters.Clear()
                        Next
                    End If
                    ' The lot branch repeats the country branch exactly: same read, same character
                    ' rule, same fixed UPDATE values.
                    If Me.Choix_Pays = "" And Me.Choix_Lot <> "" Then
                        Dim z As Integer
                        For z = 0 To UBound(CléConcernés)
                            Me.RequeteBddTimbres.CommandText = "SELECT Utilisateur3 FROM Timbres WHERE Clef=?"
                            Me.RequeteBddTimbres.Parameters.Clear()
                            Me.RequeteBddTimbres.Parameters.AddWithValue("@Clef", CléConcernés(z))
                            Dim LectureBdd As OleDbDataReader = Me.RequeteBddTimbres.ExecuteReader
                            LectureBdd.Read()
                            champutilisateur = LectureBdd.GetValue(0).ToString
                            LectureBdd.Close()
                            If champutilisateur.Length <= 5 Then
                                champutilisateur = "XXXXQ0X"
                            End If
                            Mid(champutilisateur, 6, 1) = "2"
                            Me.RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = 1, NbOblitere = 0, Utilisateur3 = ? WHERE Clef=?"
                            Me.RequeteBddTimbres.Parameters.Clear()
                            Me.RequeteBddTimbres.Parameters.AddWithValue("@Utilisateur3", champutilisateur)
                            Me.RequeteBddTimbres.Parameters.AddWithValue("@Clef", CléConcernés(z))
                            Me.RequeteBddTimbres.ExecuteNonQuery()
                            Me.RequeteBddTimbres.Parameters.Clear()
                        Next
                    End If
                    ' Commits this year's updates before BddTimbres is disposed at End Using.
                    Me.ConnectBddTimbres.Commit()
                    Me.BddTimbres.Close()
                Catch ex As Exception
                    ' The message names the failed year through Sélect_Années(i), which was copied
                    ' before the selection changed.
                    Me.BddTimbres.Close()
                    MsgBox("Année " & Sélect_Années(i).ToString & " : les timbres n'ont pas été modifiés." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Timbres neufs par année")
                End Try
            End Using
            ' Reopened on every pass so the next year's BeginTransaction has a live connection.
            Me.BddTimbres = New System.Data.OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            Me.BddTimbres.Open()
        Next
        ' After processing, every originally selected year is selected again in reverse order,
        ' with SelMultiple raised during the assignments.
        Me.Liste_Années.ClearSelected()
        Me.SelMultiple = True
        For i = CInt(dimtbl) To 0 Step -1
            Me.Liste_Années.SelectedIndex = IndexAnnées(i)
        Next
        Me.SelMultiple = False
        Me.Cursor = Cursors.Default
    End Sub
#End Region

#Region "TIMBRES OBLITERES PAR ANNEE"
    ''' <summary>
    ''' Used-stamp counterpart of the per-year mint command: it resets Catal_Collec, runs
    ''' Menu_AnnéeOblitéré and refreshes through Bouton_C_Click.
    ''' </summary>
    Private Sub ToolStripMenu_AnnéeOblitéré_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem6.Click
        EntréeRecherche = True
        AlbumsModif = True
        Me.Catal_Collec = 0
        Menu_AnnéeOblitéré()
        Bouton_C_Click(Nothing, Nothing)
    End Sub
#End Region
End Class
