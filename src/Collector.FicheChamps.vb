Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared MouseEnter handler for the stamp, pochette and catalogue picture boxes. It writes the
    ''' hovered box's help text into Label_Photo, then appends a size summary of the stamp image.
    ''' When the magnifier is on, it also precomputes the scale and margins that
    ''' PictureBox_Timbre_MouseMove uses to map the cursor onto the original image.
    ''' </summary>
    Private Sub PictureBox_Timbre_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox_Timbre.MouseEnter, PictureBox_Pochette.MouseEnter, PictureBox_Gestion_Catalogue.MouseEnter

        ' The stamp tooltip is written first for every sender, and the pochette and catalogue
        ' branches further down overwrite it. Removing the trailing hint line keeps only the
        ' useful help text.
        Label_Photo.Text = ToolTip_Aide.GetToolTip(PictureBox_Timbre).Replace(vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.", "")

        ' Both tests are evaluated, because And does not short-circuit. The size block runs only
        ' for a selected stamp whose temporary image path does not contain "manquant".
        If InStr(ImageLocationTemp.ToLower, "manquant") = 0 And Liste_Timbres.SelectedIndex <> -1 Then

            Dim Fichier As FileStream = Nothing

            Try

                ' If PictureBox_Timbre has no image, this line throws and the Catch skips the
                ' whole size block.
                Dim LargeurImage As Integer = PictureBox_Timbre.Image.Width            ' Image largeur.
                Dim HauteurImage As Integer = PictureBox_Timbre.Image.Height           ' Image hauteur.
                Dim Reso As Integer = CInt(PictureBox_Timbre.Image.HorizontalResolution)           ' Image résolution.

                ' Dimensions proposées arrondies au mm supérieur avec 2mm de marge.
                Dim Dim_X_proposé = 4 + Math.Round(LargeurImage * 25.4 / Reso)
                Dim Dim_Y_proposé = 4 + Math.Round(HauteurImage * 25.4 / Reso)

                ' Fichier JPG maquette.
                Fichier = New FileStream(PictureBox_Timbre.ImageLocation, FileMode.Open, FileAccess.Read)
                Dim Octets As Long = Fichier.Length
                Fichier.Close()

                If InStr(PictureBox_Timbre.ImageLocation.ToLower, "manquant") = 0 Then
                    ' The DPI shown here comes from the pochette box's image, rounded up, not from
                    ' the stamp image used above.
                    Label_Résolution.Text = "(Avec JPG à " & CStr(Math.Ceiling(PictureBox_Pochette.Image.HorizontalResolution)) & " DPI)"
                    TextBox_DimensionsProposées.Text = CStr(Dim_X_proposé) & "x" & CStr(Dim_Y_proposé)
                Else
                    Label_Résolution.Text = ""
                End If

                ' Once SortieSurManquant is True, Label_DimScan is no longer rebuilt, and the text
                ' from an earlier pass is reused below.
                If SortieSurManquant = False Then
                    ' Ne pas activer SortieSurManquant sur des images chargées avec une photo manquante.
                    If Ysouris - Panel_Images.Location.Y > 90 Then SortieSurManquant = True
                    If ImagePerso <> "" Then
                        ' Example: 472 x 590 px at 300 DPI gives "40.0 x 50.0 mm". The byte count
                        ' divided by 1024 is printed with one decimal.
                        Label_DimScan.Text = "Image personnelle de " & CStr(LargeurImage) & " x " & CStr(HauteurImage) & " px à " & CStr(Reso) & " DPI = " & (25.4 * LargeurImage / Reso).ToString("F1") & " x " & (25.4 * HauteurImage / Reso).ToString("F1") & " mm - " & Format(Octets / 1024, "### ###.0") & " Ko."
                    Else
                        Label_DimScan.Text = "Image de " & CStr(LargeurImage) & " x " & CStr(HauteurImage) & " px à " & CStr(Reso) & " DPI = " & (25.4 * LargeurImage / Reso).ToString("F1") & " x " & (25.4 * HauteurImage / Reso).ToString("F1") & " mm - " & Format(Octets / 1024, "### ###.0") & " Ko."
                    End If
                End If
                Label_Alerte_Pochette.Text = ""
                Label_Photo.Text &= vbCrLf & Label_DimScan.Text
            Catch ex As Exception
                ' The stream is already closed on the normal path, so this only matters when an
                ' exception hit after it was opened. Labels set before the failure keep their new
                ' text.
                If IsNothing(Fichier) = False Then Fichier.Close()
            End Try

        End If

        ' sender.name is resolved late-bound, so sender must expose a Name member. For the other
        ' two boxes, their own tooltip replaces the stamp text.
        If sender.name = "PictureBox_Gestion_Catalogue" Then
            Label_Photo.Text = ToolTip_Aide.GetToolTip(PictureBox_Gestion_Catalogue).Replace(vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.", "")
            If Liste_Timbres.SelectedIndex <> -1 And InStr(PictureBox_Timbre.ImageLocation.ToLower, "manquant") = 0 Then Label_Photo.Text &= vbCrLf & Label_DimScan.Text
        End If

        If sender.name = "PictureBox_Pochette" Then
            Label_Photo.Text = ToolTip_Aide.GetToolTip(PictureBox_Pochette).Replace(vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.", "")
            If Liste_Timbres.SelectedIndex <> -1 And InStr(PictureBox_Timbre.ImageLocation.ToLower, "manquant") = 0 Then Label_Photo.Text &= vbCrLf & Label_DimScan.Text
        End If

        ' Magnifier setup runs only with the checkbox ticked, a photo file name set and an image
        ' loaded.
        If CheckBox_Loupe.Checked = True And Fichier_Photo <> "" And IsNothing(PictureBox_Timbre.Image) = False Then

            ' Positionner la loupe au premier plan.
            Panel_Zoom.BringToFront()

            ' Effacer le mode Zoom 2.
            Panel_Zoom.Visible = True
            Panel_Zoom2.Visible = False

            ' Modifier le pointeur de la souris.
            PictureBox_Timbre.Cursor = Cursors.Cross

            ' Largeur et hauteur de l'image affichée.
            LgDébut = PictureBox_Timbre.Width
            HtDébut = PictureBox_Timbre.Height
            ' Rapport is the width/height ratio of the display box. It is compared with the
            ' original image's ratio to find which side fills the box.
            Dim Rapport = LgDébut / HtDébut

            ' Largeur et hauteur de la zone à copier.
            LZoneCopie = 120
            HZoneCopie = 120

            ' Coefficient Zoom de l'image.
            CoeffX = LgDébut / LargeurOriginale
            CoeffY = HtDébut / HauteurOriginale

            ' Coefficient Zoom seul sur image originale recalculé sans déformation.
            CoeffXY = LargeurOriginale / HauteurOriginale

            ' Worked example: a 400x300 box gives Rapport 1.33, and a 1200x600 original gives
            ' CoeffXY 2. The image is wider, so CoeffY = CoeffX = 400/1200 = 0.333, and MargeY =
            ' Int((300 - 600*0.333)/2) = 50.
            If CoeffXY > Rapport Then
                ' Image horizontale ou presque carrée.
                CoeffY = CoeffX
                ' Calcul des marges locales du PictureBox.
                MargeY = Int((HtDébut - HauteurOriginale * CoeffY) / 2)
                MargeX = 0
            Else
                ' Image verticale.
                CoeffX = CoeffY
                ' Calcul des marges locales du PictureBox.
                MargeX = Int((LgDébut - LargeurOriginale * CoeffX) / 2)
                MargeY = 0
            End If

            ' ImageOriginaleRecadree must be built here, before any MouseMove, because that
            ' handler clones its zoom region from it.
            ImageOriginaleRecadree = RecadrerImage(ImageOriginale, LZoneCopie, HZoneCopie)

        End If

    End Sub
    ''' <summary>
    ''' Maps the cursor from box coordinates to original-image coordinates using MargeX/MargeY and
    ''' CoeffX/CoeffY from MouseEnter. It then shows a 120x120 region in PictureBox_Zoom and the RGB
    ''' value of the hovered pixel. Nothing happens without a photo file or with the magnifier off.
    ''' </summary>
    Private Sub PictureBox_Timbre_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Timbre.MouseMove

        If Fichier_Photo = "" Then Exit Sub

        If CheckBox_Loupe.Checked = True Then

            Try

                Xsouris = e.X
                Ysouris = e.Y

                ' These bounds enclose the part of the box actually covered by the image,
                ' excluding the centring margins.
                Dim MargeGauche = MargeX
                Dim MargeDroite = PictureBox_Timbre.Width - MargeX
                Dim MargeHaut = MargeY
                Dim MargeBas = PictureBox_Timbre.Height - MargeY

                ' Both values stay 0 when the cursor is over a margin, and the test at XImage +
                ' YImage skips the colour readout. The exact top-left image corner also maps to
                ' 0,0 and is skipped.
                Dim XImage As Object = 0
                Dim YImage As Object = 0

                If Xsouris >= MargeGauche And Xsouris <= MargeDroite And Ysouris >= MargeHaut And Ysouris <= MargeBas Then
                    ' Continuing the example, cursor (200,150) gives XImage = 200/0.333 = 600 and
                    ' YImage = (150-50)/0.333 = 300.
                    XImage = (Xsouris - MargeX) / CoeffX
                    YImage = (Ysouris - MargeY) / CoeffY
                    ' If the rectangle falls outside the image, Clone throws. The empty Catch
                    ' swallows it, so the zoom keeps its previous picture and the label is not
                    ' updated.
                    ZoneCopie = New RectangleF(XImage, YImage, LZoneCopie, HZoneCopie)
                    PictureBox_Zoom.BackgroundImage = ImageOriginaleRecadree.Clone(ZoneCopie, ImageOriginaleRecadree.PixelFormat)
                End If

                If XImage + YImage <> 0 Then
                    ' Int floors the fractional coordinates before GetPixel reads ImageOriginale.
                    Dim MaCouleurPoint As Color = ImageOriginale.GetPixel(Int(XImage), Int(YImage))
                    Label_Photo.Text = "Position de la loupe X=" & Int(XImage) & ", Y=" & Int(YImage) & " / Couleur du point survolé R=" & MaCouleurPoint.R.ToString() & ", V=" & MaCouleurPoint.G.ToString() & ", B=" & MaCouleurPoint.B.ToString()
                    Label_Photo.Text &= vbCrLf & Label_DimScan.Text
                End If

            Catch ex As Exception
            End Try

        End If

    End Sub
    ''' <summary>
    ''' Shared MouseLeave handler for the three picture boxes. It clears Affectation_Image, swaps
    ''' the magnifier panel back to Panel_Zoom2, clears the zoom image, restores the hand cursor and
    ''' resets the info icon.
    ''' </summary>
    Private Sub PictureBox_Timbre_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox_Timbre.MouseLeave, PictureBox_Pochette.MouseLeave, PictureBox_Gestion_Catalogue.MouseLeave

        Affectation_Image = False

        If CheckBox_Loupe.Checked = True Then

            ' Supprimer la loupe.
            Panel_Zoom.Visible = False
            Panel_Zoom2.Visible = True

            PictureBox_Timbre.BackColor = Color.Black

            ' Supprimer l'image de zoom.
            PictureBox_Zoom.BackgroundImage = Nothing
            PictureBox_Zoom.BackColor = Color.White

            ' Modifier le pointeur de la souris.
            PictureBox_Timbre.Cursor = Cursors.Hand

        End If

        ' The info icon is reset whether or not the magnifier was active.
        PictureBox_Possession.Image = My.Resources.ic_info

    End Sub
    ''' <summary>
    ''' Clears every detail field of the stamp form. Country, lot and year text are kept while their
    ''' lists still have a selection, so the current browsing context survives. The three quality
    ''' combos need at least one item, or Items(0) throws. It ends with the photo paths emptied, the
    ''' three picture boxes set to the transparent resource, the image panel disabled and AModifier
    ''' False.
    ''' </summary>
    Private Sub Raz_Détails()

        If Liste_Pays.SelectedIndex = -1 Then ComboBox_Pays.Text = ""
        If Liste_Lots_Thèmes.SelectedIndex = -1 Then ComboBox_Lots.Text = ""
        If Liste_Années.SelectedIndex = -1 Then TextBox_Année.Text = ""
        If Liste_Timbres.SelectedIndex = -1 Then Liste_Timbres.BackColor = Color_Catalogue_Exit

        TextBox_Numero_Timbre.Text = ""

        ComboBox_NbTotal.Text = "aucun"
        ComboBox_NbNeuf.Text = "aucun"
        ComboBox_NbOblitere.Text = "aucun"

        ComboBox_NbTotal1.Text = "aucun"
        ComboBox_NbNeuf1.Text = "aucun"
        ComboBox_NbOblitere1.Text = "aucun"

        ComboBox_NbTotal2.Text = "aucun"
        ComboBox_NbNeuf2.Text = "aucun"
        ComboBox_NbOblitere2.Text = "aucun"

        ComboBox_Page.Text = "A définir"
        TextBox_DateEmission.Text = ""
        TextBox_DateRetrait.Text = ""
        TextBox_Tirage.Text = ""
        ComboBox_Dentelure.Text = ""
        ComboBox_Impression.Text = ""
        ComboBox_Graveur.Text = ""
        ComboBox_Dessinateur.Text = ""
        TextBox_Numero2.Text = ""
        ComboBox_Numero3.Text = ""
        TextBox_CoteNeuf.Text = ""
        TextBox_Valeur.Text = ""
        TextBox_Valeur1.Text = ""
        TextBox_Valeur2.Text = ""
        TextBox_CoteOblitere.Text = ""
        TextBox_ValeurCouleur.Text = ""
        TextBox_Description.Text = ""
        Label_Car_Desc.Text = ""
        RichTextBox_Observation.Text = ""
        Label_Car_Obs.Text = ""
        Label_Gérer_Timbre.Text = ""

        CheckBox_Série.Checked = False

        CheckBox_Vendre.Checked = False
        CheckBox_Acheter.Checked = False

        ComboBox_Qualité.Text = ComboBox_Qualité.Items(0)
        ComboBox_QualitéDispo.Text = ComboBox_QualitéDispo.Items(0)
        ComboBox_QualitéManco.Text = ComboBox_QualitéManco.Items(0)

        Panel_Images.Enabled = False
        CptDos = 0
        Fichier_Photo = ""
        Fichier_PhotoDos = ""
        PictureBox_Timbre.Image = My.Resources.Transparent
        PictureBox_Timbre.ImageLocation = ""
        PictureBox_Timbre.Refresh()
        PictureBox_Gestion_Catalogue.Image = My.Resources.Transparent
        PictureBox_Gestion_Catalogue.ImageLocation = ""
        PictureBox_Gestion_Catalogue.Refresh()
        PictureBox_Pochette.Image = My.Resources.Transparent
        PictureBox_Pochette.ImageLocation = ""
        PictureBox_Pochette.Refresh()

        AModifier = False

    End Sub
    ''' <summary>
    ''' IsDate follows the current culture, and an empty field also fails it, so leaving the field
    ''' blank shows the message too.
    ''' </summary>
    Private Sub TextBox_DateEmission_Leave(sender As Object, e As EventArgs) Handles TextBox_DateEmission.Leave

        If IsDate(TextBox_DateEmission.Text) = False Then
            TextBox_DateEmission.Text = ""
            Label_Photo.Text = "Saisir une date valide au format jj/mm/aaaa."
            AModifier = False
        End If

    End Sub
    Private Sub TextBox_DateRetrait_Leave(sender As Object, e As EventArgs) Handles TextBox_DateRetrait.Leave

        If IsDate(TextBox_DateRetrait.Text) = False Then
            TextBox_DateRetrait.Text = ""
            Label_Photo.Text = "Saisir une date valide au format jj/mm/aaaa."
            AModifier = False
        End If

    End Sub
    Private Sub TextBox_Numero2_Enter(sender As Object, e As EventArgs) Handles TextBox_Numero2.Enter

        Label_Photo.Text = "Format : Abscisse x Ordonnée en mm (Coin supérieur gauche). Exemple : 120x150"

    End Sub
    ''' <summary>
    ''' Fills the size suggestions with the distinct Numero3 values already stored for the current
    ''' country or lot. When both are set, the lot query wins because it is assigned second. The
    ''' country query keeps only stamps outside any lot, and both skip years up to 1800.
    ''' </summary>
    Private Sub ComboBox_Numero3_Enter(sender As Object, e As EventArgs) Handles ComboBox_Numero3.Enter

        Label_Photo.Text = "Format : Longueur x Hauteur en mm (Coin supérieur gauche). Exemple : 24x28"

        If Choix_Pays = "" And Choix_Lot = "" Then Exit Sub

        Dim MaCommande As OleDb.OleDbCommand = BddTimbres.CreateCommand()
        If Choix_Pays <> "" Then
            MaCommande.CommandText = "SELECT DISTINCT Numero3 FROM Timbres WHERE (Pays = ?) AND (Numero3 IS NOT NULL) AND (Numero3 <> '') AND (Lot IS NULL) AND (Annee > 1800) ORDER BY Numero3"
            MaCommande.Parameters.Clear()
            MaCommande.Parameters.AddWithValue("@Pays", Choix_Pays)
        End If
        If Choix_Lot <> "" Then
            MaCommande.CommandText = "SELECT DISTINCT Numero3 FROM Timbres WHERE (Lot = ?) AND (Numero3 IS NOT NULL) AND (Numero3 <> '') AND (Annee > 1800) ORDER BY Numero3"
            MaCommande.Parameters.Clear()
            MaCommande.Parameters.AddWithValue("@Lot", Choix_Lot)
        End If
        Dim MyReader As OleDb.OleDbDataReader = MaCommande.ExecuteReader()
        ComboBox_Numero3.Items.Clear()
        ' After Clear this IndexOf is always -1, so any non-empty typed text becomes the first
        ' item and is not lost.
        If ComboBox_Numero3.Items.IndexOf(ComboBox_Numero3.Text) = -1 And ComboBox_Numero3.Text <> "" Then ComboBox_Numero3.Items.Add(ComboBox_Numero3.Text)
        While MyReader.Read

            If IsDBNull(MyReader.GetValue(0)) = False And ComboBox_Numero3.Items.IndexOf(MyReader.GetValue(0)) = -1 Then
                ComboBox_Numero3.Items.Add(MyReader.GetValue(0))
            End If

        End While

        ' Fermer le Reader.
        MyReader.Close()

    End Sub
    ''' <summary>
    ''' Normalises a position written as width x height in mm. Example: "12,5 X 30" becomes
    ''' "12,5x30", and Val stops at the comma, so the result is "12x30". Text with no "x" leaves
    ''' both parts "0" and is rejected. Accepted values run from 1 to 210 by 1 to 297.
    ''' </summary>
    Private Sub TextBox_Numero2_Leave(sender As Object, e As EventArgs) Handles TextBox_Numero2.Leave

        If TextBox_Numero2.Text = "" Then Exit Sub

        TextBox_Numero2.Text = TextBox_Numero2.Text.Replace(" ", "").Replace("&", "").ToLower
        Dim pos As Integer = InStr(1, TextBox_Numero2.Text, "x")
        Dim Dim_L As String = "0"
        Dim Dim_H As String = "0"
        If pos > 0 Then
            Dim_L = Mid(TextBox_Numero2.Text, 1, pos - 1)
            Dim_H = Mid(TextBox_Numero2.Text, pos + 1, 20)
        End If

        If Val(Dim_L) <= 0 Or Val(Dim_H) <= 0 Or Val(Dim_L) > 210 Or Val(Dim_H) > 297 Then
            Label_Photo.Text = "Format incorrect ou valeurs supérieures à 210x297."
            TextBox_Numero2.Text = ""
        Else
            TextBox_Numero2.Text = Int(Val(Dim_L)) & "x" & Int(Val(Dim_H))
        End If

    End Sub
    ''' <summary>
    ''' Same parsing as TextBox_Numero2_Leave, with a 300x300 limit. An invalid entry falls back to
    ''' the dimensions proposed in MouseEnter, if any. The SelectedIndexChanged handler is then
    ''' called directly with Nothing arguments, so it must not use sender or e.
    ''' </summary>
    Private Sub ComboBox_Numero3_Leave(sender As Object, e As EventArgs) Handles ComboBox_Numero3.Leave

        If ComboBox_Numero3.Text = "" Then Exit Sub
        Label_Alerte_Pochette.Text = ""

        Dim Sauve = ComboBox_Numero3.Text
        ComboBox_Numero3.Text = ComboBox_Numero3.Text.Replace(" ", "").Replace("&", "").ToLower
        Dim pos As Integer = InStr(1, ComboBox_Numero3.Text, "x")
        Dim Dim_L As String = "0"
        Dim Dim_H As String = "0"
        If pos > 0 Then
            Dim_L = Mid(ComboBox_Numero3.Text, 1, pos - 1)
            Dim_H = Mid(ComboBox_Numero3.Text, pos + 1, 20)
        End If
        If Val(Dim_L) <= 0 Or Val(Dim_H) <= 0 Or Val(Dim_L) > 300 Or Val(Dim_H) > 300 Then
            Label_Alerte_Pochette.Text = "Valeurs incorrectes."
            Label_Photo.Text = "Format incorrect ou valeurs supérieures à 300x300 mm."
            If TextBox_DimensionsProposées.Text <> "" Then
                ComboBox_Numero3.Text = TextBox_DimensionsProposées.Text
            Else
                ComboBox_Numero3.Text = ""
            End If
        Else
            ComboBox_Numero3.Text = Int(Val(Dim_L)) & "x" & Int(Val(Dim_H))
        End If
        ComboBox_Numero3_SelectedIndexChanged(Nothing, Nothing)

    End Sub
    ''' <summary>
    ''' GetDoubleSQL returns a dot-decimal string, compared late-bound against the Int32 maximum.
    ''' The final format groups digits with spaces, for example 1234567 becomes "1 234 567". Trim
    ''' drops the leading literal spaces left for short numbers. Val skips spaces, so an already
    ''' formatted value reparses unchanged.
    ''' </summary>
    Private Sub TextBox_Tirage_Leave(sender As Object, e As EventArgs) Handles TextBox_Tirage.Leave

        If GetDoubleSQL(TextBox_Tirage.Text) > 2147483647 Then TextBox_Tirage.Text = "2147483647"
        If Val(TextBox_Tirage.Text) < 0 Then TextBox_Tirage.Text = ""
        If TextBox_Tirage.Text <> "" Then TextBox_Tirage.Text = Trim(Format(Val(TextBox_Tirage.Text), "# ### ### ###"))
        AModifier = False

    End Sub
    ''' <summary>
    ''' Builds a SQL string literal, doubling quotes, so O'Hara becomes 'O''Hara'. Empty input
    ''' returns the bare keyword NULL.
    ''' </summary>
    Public Function GetStringSQL(Stmp As String)

        If Stmp = "" Then Return "NULL"
        Return "'" & Stmp.Replace("'", "''") & "'"

    End Function
    ''' <summary>
    ''' Turns a typed amount into an unsigned number with a dot decimal for SQL text. Currency signs
    ''' are removed and dots become commas, and IsNumeric is tried under the current culture, then
    ''' again with dots. Example: "-12.50 €" returns "12.5" when either form parses. Unparseable
    ''' input returns the Integer 0, not a string.
    ''' </summary>
    Public Function GetDoubleSQL(sTmp As String)

        If sTmp = "NULL" Or sTmp = "" Then sTmp = "0"
        Dim R As Object = 0
        sTmp = Replace(sTmp, "€", "")
        sTmp = Replace(sTmp, "$", "")
        sTmp = Trim(Replace(sTmp, ".", ","))

        If IsNumeric(sTmp) Then
            Dim CoteNumeric As Double = Math.Abs(CDbl(sTmp))
            R = Replace(CStr(CoteNumeric), ",", ".")
        Else
            sTmp = Replace(sTmp, ",", ".")
            If IsNumeric(sTmp) Then
                Dim CoteNumeric As Double = Math.Abs(CDbl(sTmp))
                R = Replace(CStr(CoteNumeric), ",", ".")
            End If
        End If
        GetDoubleSQL = R

    End Function
    ''' <summary>
    ''' Same two-pass parsing as GetDoubleSQL, also stripping narrow no-break spaces, spaces and
    ''' question marks used as group separators. The result is formatted by FormatCurrency with two
    ''' decimals in the current culture. Abs means the parentheses option for negatives never
    ''' applies.
    ''' </summary>
    Private Function GetEuro(ByVal sTmp As String)
        'Retourne une valeur Euro SQL convertie à partir d'une valeur Monnaie Euro.

        If sTmp = "NULL" Or sTmp = "" Then sTmp = "0"
        Dim R As Object = 0

        sTmp = Replace(sTmp, ".", ",")
        sTmp = Replace(sTmp, ChrW(&H202F), "")
        sTmp = Replace(sTmp, "?", "")
        sTmp = Replace(sTmp, " ", "")

        If IsNumeric(sTmp) Then
            Dim CoteNumeric As Double = Math.Abs(CDbl(sTmp))
            R = FormatCurrency(CoteNumeric, 2, , TriState.True, TriState.True)
        Else
            sTmp = Replace(sTmp, ",", ".")
            If IsNumeric(sTmp) Then
                Dim CoteNumeric As Double = Math.Abs(CDbl(sTmp))
                R = FormatCurrency(CoteNumeric, 2, , TriState.True, TriState.True)
            End If
        End If

        Return R

    End Function
    ''' <summary>
    ''' Strips separators and currency signs, then converts with CDbl. Text still not numeric makes
    ''' CDbl throw, and this function does not catch it. Empty input returns 0.
    ''' </summary>
    Private Function GetDblMonnaie(ByVal sTmp As String) As Object
        'Retourne : La cote de catalogue en monnaie euro.
        '           A convertir avant utilisation par CDbl(Monnaie), si besoin.

        Dim Rep As Object = 0
        If sTmp = "" Then Return Rep
        Rep = CDbl(sTmp.Replace(ChrW(&H202F), "").Replace(" ", "").Replace("€", "").Replace("?", "").Replace("$", "").Replace("£", ""))
        Return Rep

    End Function
    ''' <summary>
    ''' Removes characters that Windows forbids in file names, trims the result and writes it back
    ''' into ComboBox_Pays. It returns it as a quoted SQL literal. Unlike GetStringSQL, empty input
    ''' returns two quotes, not NULL.
    ''' </summary>
    Public Function GetStringPays(Stmp As String)
        Stmp = Stmp.Replace("\", "")
        Stmp = Stmp.Replace("?", "")
        Stmp = Stmp.Replace("/", "")
        Stmp = Stmp.Replace(":", "")
        Stmp = Stmp.Replace("""", "")
        Stmp = Stmp.Replace("<", "")
        Stmp = Stmp.Replace(">", "")
        Stmp = Stmp.Replace("|", "")
        Stmp = Trim(Stmp)
        ComboBox_Pays.Text = Stmp
        Return "'" & Stmp.Replace("'", "''") & "'"
    End Function
    ''' <summary>
    ''' Same cleaning and quoting as GetStringPays, writing the cleaned text into ComboBox_Lots
    ''' instead.
    ''' </summary>
    Private Function GetStringLot(Stmp As String)
        Stmp = Stmp.Replace("\", "")
        Stmp = Stmp.Replace("?", "")
        Stmp = Stmp.Replace("/", "")
        Stmp = Stmp.Replace(":", "")
        Stmp = Stmp.Replace("""", "")
        Stmp = Stmp.Replace("<", "")
        Stmp = Stmp.Replace(">", "")
        Stmp = Stmp.Replace("|", "")
        Stmp = Trim(Stmp)
        ComboBox_Lots.Text = Stmp
        Return "'" & Stmp.Replace("'", "''") & "'"
    End Function

End Class
