' Builds the HTML markup for one item placed on an album page and returns it as a string.
' GenerateHtmlTimbre takes one of two paths depending on the year. For a stamp, it draws an
' absolutely positioned div that stacks optional frame images, the photo, a status badge, the
' stamp number and a colour label. Otherwise it draws a free text block whose size, colour,
' alignment and style are all packed into the colour parameter. Every position and size is an
' album measurement multiplied by dCoeff. ChaineJs escapes values for the tooltip script, and
' LongueurString measures the colour label in the class font sPoliceTextes so the label can be
' placed.
Imports System.IO
Imports System.IO.Ports
Imports System.Net
Imports System.Math
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports Microsoft.Win32
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Media

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' sAnnee must convert to an integer, or CInt throws. nNbOblitere arrives as a string and is
    ''' converted implicitly wherever it takes part in arithmetic or comparisons below. The result
    ''' is empty for a year of 1800 or lower when bTextes is off.
    ''' </summary>
    Public Function GenerateHtmlTimbre(ByVal nNbTbrTotal As Integer, ByVal nNbOblitere As String, ByVal sDescription As String, ByVal sCouleur As String, ByVal dCoeff As Double, ByVal sNumero As String, ByVal sAnnee As String, ByVal sPays As String, ByVal sX As Integer, ByVal sY As Integer,
                                  ByVal sWidth As Double, ByVal sHeight As Double, ByVal bNumerotation As Boolean,
                                  ByVal bEncadrement As Boolean, ByVal bFondNoir As Boolean, ByVal bPhotos As Boolean,
                                  ByVal bClasses As Boolean, ByVal bTextes As Boolean,
                                  ByVal sObservation As String, ByVal bZoom As Boolean,
                                  ByVal bValeurCouleur As Boolean, ByVal bEnNoirEtBlanc As Boolean)

        Dim sChemin
        Dim sPhoto = "Photos/SUPPRIMER.GIF"
        Dim bTimbreNeuf = "Photos/NEUF.GIF"
        Dim bTimbreNeufOblit = "Photos/NEUFOBLIT.GIF"
        Dim bTimbreOblique = "Photos/OBLITERE.GIF"

        Dim sHtmlTimbre

        sHtmlTimbre = ""
        ' A year above 1800 marks a stamp. Anything else is a text entry, drawn only when bTextes
        ' is set.
        If CInt(sAnnee) > 1800 Then

            'DEBUT Cadre Blanc-Noir contour du timbre 
            sHtmlTimbre += "<div id=""" + WebUtility.HtmlEncode(sNumero) + """"
            If bZoom Then sHtmlTimbre += " class=""dragclass"""
            ' Positions are rounded after scaling, and CInt rounds halves to even: sX 25 with
            ' dCoeff 2.5 gives CInt(62.5) = 62px.
            sHtmlTimbre += " style=""position:absolute; left:" + CInt(sX * dCoeff).ToString + "px; top:" + CInt(sY * dCoeff).ToString + "px; z-index:" + WebUtility.HtmlEncode(sNumero) + ";"">"
            ' The frame is two images under the photo. The black one is width+10 at left -5 and
            ' height+8 at top -4, a 5px and 4px margin. The white one is 4px and 3px, which leaves
            ' a 1px black line around a white band.
            If bEncadrement Then
                sHtmlTimbre += "<img src=Photos/BLACK.JPG width=" + (CInt(sWidth * dCoeff) + 10).ToString + "px; height=" + (CInt(sHeight * dCoeff) + 8).ToString + "px; style="""
                sHtmlTimbre += "position:absolute; left:-5px; top:-4px; z-index:0"">"
                sHtmlTimbre += "<img src=Photos/WHITE.JPG width=" + (CInt(sWidth * dCoeff) + 8).ToString + "px; height=" + (CInt(sHeight * dCoeff) + 6).ToString + "px; style="""
                sHtmlTimbre += "position:absolute; left:-4px; top:-3px; z-index:1"">"
            End If
            ' A 1px black edge around the photo at z-index 2. It is skipped in black-and-white
            ' mode, where the photo carries its own white border instead.
            If bFondNoir And bEnNoirEtBlanc = False Then
                sHtmlTimbre += "<img src=Photos/BLACK.JPG width=" + (CInt(sWidth * dCoeff) + 2).ToString + "px; height=" + (CInt(sHeight * dCoeff) + 2).ToString + "px; style="""
                sHtmlTimbre += "position:absolute; left:-1px; top:-1px; z-index:2"">"
            End If
            'FIN Cadre Blanc-Noir contour du timbre

            'DEBUT Photo timbre
            If bPhotos Then
                sChemin = "Photos/" + sPays + "/N" + sNumero + ".jpg"
                ' If the full-size photo is missing, MANQUANT.JPG is shown and no thumbnail is
                ' looked up.
                If File.Exists(Dossier_Appli + "/" + sChemin) = False Then
                    sChemin = "Photos/MANQUANT.JPG"
                Else
                    Dim bModeMin As Boolean
                    Dim chemin_img As String
                    ' A thumbnail is used only when the page list does not have exactly one page
                    ' selected and the thumbnail file exists. With a single page selected, or no
                    ' thumbnail, the full photo is used.
                    bModeMin = (ListBox_PagesAlbum.SelectedItems.Count = 1)
                    chemin_img = "N" + sNumero + ".jpg"      'chemin de la miniature
                    sChemin = "Miniatures/" + sPays + "/" + chemin_img
                    If (bModeMin = False) And File.Exists(Dossier_Appli + "/" + sChemin) Then
                        'OK
                    Else
                        'non existant -> image normale pour le momemt
                        sChemin = "Photos/" + sPays + "/N" + sNumero + ".jpg"
                    End If
                End If
                ' The tooltip image is the stamp size times 8, or times 3 for stamps wider than 70
                ' units. A 30x40 stamp gives 240x320, and an 80x60 stamp gives 240x180.
                Dim nMultiplicateur = 8
                If sWidth > 70 Then nMultiplicateur = 3

                Dim sWidthUtil As Double = sWidth
                Dim sHeightUtil As Double = sHeight
                ' In black-and-white mode the photo is shrunk by 8 units each way and gets a white
                ' border of about 4.21 scaled units, so the bordered image stays close to the
                ' stamp size.
                Dim sEpaisseurCadre_sNoirEtBlanc As String = CInt(4.21 * dCoeff).ToString + "px"
                If bEnNoirEtBlanc Then
                    sWidthUtil -= 8
                    sHeightUtil -= 8
                End If

                sHtmlTimbre += "<img src=""" + WebUtility.HtmlEncode(sChemin) + """"
                If bZoom = False Then
                    ' Values are first escaped for the single-quoted JavaScript strings, and
                    ' double quotes in the description and colour become two escaped apostrophes.
                    ' The whole call is then HTML-encoded because it sits inside a double-quoted
                    ' attribute. In zoom mode no tooltip is attached.
                    sHtmlTimbre += " onmouseover=""" + WebUtility.HtmlEncode("doTooltip(event,'" + ChaineJs(sChemin) + "','" + ChaineJs(sPays) + " / " + ChaineJs(sAnnee) + " / n° " + ChaineJs(sNumero) + " - " + ChaineJs(sDescription).Replace("""", "\'\'") + " - " + ChaineJs(sCouleur).Replace("""", "\'\'") + "','" + CStr(sWidth * nMultiplicateur) + "','" + CStr(sHeight * nMultiplicateur) + "')") + """ onmouseout=""hideTip()"""
                End If
                sHtmlTimbre += " width=" + CInt(sWidthUtil * dCoeff).ToString + " height=" + CInt(sHeightUtil * dCoeff).ToString + " style=""position:absolute; left:0px; top:0px; z-index:4;"
                If bEnNoirEtBlanc Then sHtmlTimbre += " border-style: solid; border-width: " + sEpaisseurCadre_sNoirEtBlanc + "; border-color: white; filter: gray alpha(opacity=75);"
                sHtmlTimbre += """>"
            End If
            'FIN Photo timbre

            'DEBUT Statut timbre
            Dim nSensStatut As String
            ' Badge height in px: with dCoeff 2 it is CInt(10) + 3 = 13.
            nSensStatut = (CInt(5 * dCoeff) + 3).ToString
            ' When bClasses is set, at most one badge is drawn, chosen by the counts. None owned
            ' gives SUPPRIMER, only unused gives NEUF, a mix gives NEUFOBLIT, and all cancelled
            ' gives OBLITERE. With 3 total and 1 cancelled, 3-1 > 0 and 1 > 0 select NEUFOBLIT.
            ' More cancelled than total matches no case, so no badge is drawn.
            If nNbTbrTotal = 0 And bClasses Then
                sHtmlTimbre += "<img src=""" + sPhoto + """"
                sHtmlTimbre += "height=" + nSensStatut + "px; style="""
                sHtmlTimbre += "position:absolute; left:-1px; top:-3px; z-index:5"">"
            Else
                If nNbTbrTotal - nNbOblitere > 0 And nNbOblitere = 0 And bClasses Then
                    sHtmlTimbre += "<img src=""" + bTimbreNeuf + """"
                    sHtmlTimbre += "height=" + nSensStatut + "px; style="""
                    sHtmlTimbre += "position:absolute; left:-1px; top:-3px; z-index:5"">"
                Else
                    If nNbTbrTotal - nNbOblitere > 0 And nNbOblitere > 0 And bClasses Then
                        sHtmlTimbre += "<img src=""" + bTimbreNeufOblit + """"
                        sHtmlTimbre += "height=" + nSensStatut + "px; style="""
                        sHtmlTimbre += "position:absolute; left:-1px; top:-3px; z-index:5"">"
                    Else
                        If nNbTbrTotal > 0 And nNbTbrTotal - nNbOblitere = 0 And bClasses Then
                            sHtmlTimbre += "<img src=""" + bTimbreOblique + """"
                            sHtmlTimbre += "height=" + nSensStatut + "px; style="""
                            sHtmlTimbre += "position:absolute; left:-1px; top:-3px; z-index:5"">"
                        End If
                    End If
                End If
            End If
            'FIN Statut timbre

            'DEBUT Numerotation  
            If bNumerotation Then
                sHtmlTimbre += "<font face=""" + sPoliceTextes + """"
                sHtmlTimbre += " style="""
                sHtmlTimbre += "position:absolute; "
                ' The number sits 3px below the scaled stamp height, starting a little left of
                ' centre. Width 30, an 8-character number and dCoeff 2 give CInt((15.6-8)*2) =
                ' 15px.
                sHtmlTimbre += "left:" + CInt((0.52 * sWidth - sNumero.Length) * dCoeff).ToString + "px; "
                sHtmlTimbre += "top:" + (CInt(sHeight * dCoeff) + 3).ToString + "px; "
                sHtmlTimbre += "font-size:" + CInt(2.5 * dCoeff).ToString + "px"" color=black>"
                sHtmlTimbre += WebUtility.HtmlEncode(sNumero)
                sHtmlTimbre += "</font>"
            End If
            'FIN Numerotation

            'DEBUT Valeur de couleur
            If bValeurCouleur Then
                ' ValeurCouleurHaut set to 0 puts the colour label above the stamp; any other
                ' value puts it below.
                If ValeurCouleurHaut = 0 Then
                    Dim TailleTitre

                    TailleTitre = LongueurString(dCoeff, sCouleur)
                    sHtmlTimbre += "<font face=""" + sPoliceTextes + """"
                    sHtmlTimbre += " style="""
                    sHtmlTimbre += "position:absolute; "
                    ' The left edge is half the scaled width minus the full measured width of the
                    ' text from LongueurString.
                    sHtmlTimbre += "left:" + CInt(sWidth * dCoeff / 2 - TailleTitre.Width).ToString + "px; "
                    sHtmlTimbre += "top: -" + CInt(5.5 * dCoeff).ToString + "px; "
                    sHtmlTimbre += "font-size:" + CInt(3 * dCoeff).ToString + "px"" color=black>"
                    sHtmlTimbre += WebUtility.HtmlEncode(sCouleur)
                    sHtmlTimbre += "</font>"
                Else
                    Dim TailleTitre

                    TailleTitre = LongueurString(dCoeff, sCouleur)
                    sHtmlTimbre += "<font face=""" + sPoliceTextes + """"
                    sHtmlTimbre += " style="""
                    sHtmlTimbre += "position:absolute; "
                    sHtmlTimbre += "left:" + CInt(sWidth * dCoeff / 2 - TailleTitre.Width).ToString + "px; "
                    ' Boolean True converts to -1, so subtracting 3*bNumerotation adds 3 units
                    ' when the number is shown, which moves the label below it. Height 40 and
                    ' dCoeff 2 give CInt(44.5*2) = 89px with numbering and CInt(41.5*2) = 83px
                    ' without.
                    sHtmlTimbre += "top: +" + CInt((sHeight + 1.5 - (3 * bNumerotation)) * dCoeff).ToString + "px; "
                    sHtmlTimbre += "font-size:" + CInt(3 * dCoeff).ToString + "px"" color=black>"
                    sHtmlTimbre += WebUtility.HtmlEncode(sCouleur)
                    sHtmlTimbre += "</font>"
                End If
            End If
            'FIN Valeur de couleur

            sHtmlTimbre += "</div>"
        Else
            'DEBUT Texte courrier
            If bTextes Then
                Dim sNumeroLayer As String

                ' The text layer's z-index is 6 followed by the 7th and 8th characters of sNumero,
                ' so sNumero needs at least 8 characters or Substring throws.
                sNumeroLayer = "6" + sNumero.Substring(6, 2)
                Dim IndexSeparateur
                Dim CoeffPolice
                Dim TailleTexte As Double

                ' Without a px marker the format falls back to 9px, which yields size 9, black
                ' text, default alignment and no style flags.
                IndexSeparateur = InStr(1, sCouleur, "px") ' sCouleur etant de la forme 9pxGC ou 0pxC ou 15pxC
                If IndexSeparateur = 0 Then
                    sCouleur = "9px"
                    IndexSeparateur = 2
                End If
                CoeffPolice = Mid(sCouleur, 1, IndexSeparateur - 1)
                ' The text size is a third of the number before px, then scaled: 15pxC gives 5,
                ' which is a 10px font with dCoeff 2.
                TailleTexte = CoeffPolice / 3
                Dim IndexSeparateurCouleur
                IndexSeparateurCouleur = InStr(1, sCouleur, "#")
                If IndexSeparateurCouleur = 0 Then
                    ' CoulTexte is not declared in this method, so it is class state and still
                    ' holds the last text colour after the call.
                    CoulTexte = "#000000"
                Else
                    ' The colour is the # and the six characters after it, so the string must
                    ' contain all seven or Substring throws.
                    CoulTexte = sCouleur.Substring(IndexSeparateurCouleur - 1, 7)
                End If

                sHtmlTimbre += "<div id=""" + WebUtility.HtmlEncode(sNumero) + """"
                If bZoom Then sHtmlTimbre += " class=""dragclass"""
                sHtmlTimbre += " style=""position:absolute;"
                ' The last character chooses the alignment: C centres, R right-aligns, and
                ' anything else keeps the default.
                If sCouleur.Substring(sCouleur.Length - 1, 1) = "C" Then sHtmlTimbre += " text-align: center;"
                If sCouleur.Substring(sCouleur.Length - 1, 1) = "R" Then sHtmlTimbre += " text-align: right;"
                sHtmlTimbre += " left:" + CInt(sX * dCoeff).ToString + "px;"
                sHtmlTimbre += " top:" + CInt(sY * dCoeff).ToString + "px;"
                sHtmlTimbre += " z-index:" + WebUtility.HtmlEncode(sNumeroLayer) + ";"
                sHtmlTimbre += """>"

                sHtmlTimbre += "<font "
                sHtmlTimbre += " face=""" + sPoliceTextes + """"
                sHtmlTimbre += " color=""" + WebUtility.HtmlEncode(CoulTexte) + """"
                sHtmlTimbre += " style="""
                sHtmlTimbre += "font-size:" + CInt(TailleTexte * dCoeff).ToString + "px;"
                If InStr(1, sCouleur, "G") Then
                    sHtmlTimbre += "font-weight:bold;"
                Else
                    sHtmlTimbre += "font-weight:normal;"
                End If
                If InStr(1, sCouleur, "I") Then
                    sHtmlTimbre += "font-style:italic;"
                Else
                    sHtmlTimbre += "font-style:normal;"
                End If
                If InStr(1, sCouleur, "S") Then
                    sHtmlTimbre += "text-decoration:underline;"
                Else
                    sHtmlTimbre += "text-decoration:normal;"
                End If
                ' Encoding comes before inserting <br> and restoring the &nbsp spaces, so neither is escaped.
                sHtmlTimbre += """>" + WebUtility.HtmlEncode(sObservation).Replace("&amp;nbsp", "&nbsp").Replace(vbLf, "<br>")
                sHtmlTimbre += "</font>"
                sHtmlTimbre += "</div>"
            End If
            'FIN Texte courrier
        End If

        Return sHtmlTimbre
    End Function

    Private Shared Function ChaineJs(ByVal s As String) As String
        ' Backslashes are doubled before apostrophes are escaped, because the reverse order would
        ' also double the backslash just added: l'an becomes l\'an.
        Return s.Replace("\", "\\").Replace("'", "\'")
    End Function

    ''' <summary>
    ''' Measures text in the sPoliceTextes font at CoeffZoom rounded to whole points. A throwaway
    ''' 1x1 bitmap exists only to obtain a Graphics, and the font, bitmap and Graphics are all
    ''' disposed before returning.
    ''' </summary>
    Private Function LongueurString(ByVal CoeffZoom As Double, ByVal TexteAMesurer As String) As SizeF

        Dim mFont As New Font(CStr(sPoliceTextes), CInt(CoeffZoom), FontStyle.Regular)
        Dim bmp As New Bitmap(1, 1, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim textSize As SizeF = g.MeasureString(TexteAMesurer, mFont)
        g.Dispose()
        bmp.Dispose()
        mFont.Dispose()

        Return textSize

    End Function

End Class
