Imports System.Web.UI.WebControls
Imports LordaVex.FuncoesWeb
Imports LordaVex.DAL.OLEDB

Partial Public Class Controlo1CentroCustoCategoria
    Inherits System.Web.UI.Page

#Region "Notas"
    ' No indent tabs in the page: Mono writes them into the notes textarea after its leading newline, and the browser keeps them in the note.
    Protected Overrides Function CreateHtmlTextWriter(ByVal tw As System.IO.TextWriter) As HtmlTextWriter
        Return New HtmlTextWriter(tw, "")
    End Function

    ''' <summary>
    ''' Opens the notes editor for the clicked row. The button sits in a grid cell, so
    ''' sender.Parent.Parent is the GridViewRow. The keys read from that row are kept in lblAccao so
    ''' that the TextChanged, save and delete handlers, which run on later postbacks, address the
    ''' same ObjectosImagens row.
    ''' </summary>
    Protected Sub btnNotas_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs)

        Dim data As Date
        Dim idObjecto As Long
        Dim idEmpregado As Long
        Dim gRow As GridViewRow = sender.parent.parent

        idEmpregado = Val(gRow.Cells(IndexFaltasExtrasPontogrdNumeroEmpregado).Text)
        ' When cell 6 is empty the date becomes a zero Date, so CDate never receives empty text.
        data = CDate(IIf(gRow.Cells(6).Text <> "", CDate(gRow.Cells(IndexFaltasExtrasPontogrdDataInicio).Text), 0))
        idObjecto = CLng(IIf(gRow.Cells(indexFaltasExtrasPontogrdIdObjecto).Text <> "", Val(gRow.Cells(indexFaltasExtrasPontogrdIdObjecto).Text), 0))

        ' The separators fix the split positions used by the other handlers. For example, employee
        ' 15, a date and object 0 give "15;;<date>;;;0". Split(";"c) then puts the employee at
        ' index 0, the date at index 2 and the object at index 5, so the date text itself must
        ' hold no ";".
        lblAccao.Text = idEmpregado & ";;" & data & ";;;" & idObjecto


        pnlEditNotas.Visible = True
        ' The grid label holds HTML-encoded text, so it is decoded before it is edited.
        txtNotas.Text = HttpUtility.HtmlDecode(CType(gRow.Cells(12).FindControl("lblNotas"), Label).Text)
        ' A note ending in a non-breaking space (ChrW(160)) shows the delete button and hides the
        ' upload controls. Any other note, including an empty one, shows the upload controls
        ' instead.
        btnEliminarPdf.Visible = Right(txtNotas.Text, 1) = ChrW(160)
        RotuloFileUploadFaltas.Visible = Not btnEliminarPdf.Visible
        FileUploadFaltas.Visible = Not btnEliminarPdf.Visible


    End Sub

    Protected Sub txtNotas_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtNotas.TextChanged
        Dim data As Date
        Dim contador As Integer
        Dim tipo As Integer
        Dim idObjecto As Long
        Dim idEmpregado As Long
        Dim tipoImagem As Integer
        Dim textoLimpo As String
        Dim aspas As String
        Dim sSQL As String
        Dim tabela(6) As String
        tipoImagem = 42
        Try
            'actualiza as notas
            idObjecto = CLng(lblAccao.Text.Split(";"c)(5))

            ' Object 0 means the row has no object yet, so one is created for the employee at
            ' index 0. If creation also returns 0, nothing is written.
            If idObjecto = 0 Then
                idEmpregado = CLng(lblAccao.Text.Split(";"c)(0))
                idObjecto = CriarOjectoEmpregados(idEmpregado)
            End If

            If idObjecto <> 0 Then
                tipo = tipoImagem
                data = CDate(lblAccao.Text.Split(";"c)(2))

                ' The date literal delimiter depends on the provider. A connection string
                ' containing sqloledb quotes dates with an apostrophe, and any other provider uses
                ' #.
                If InStr(LerWebConfig("ConnStr"), "sqloledb") Then
                    aspas = "'"
                Else
                    aspas = "#"
                End If

                ' The ChrW(160) marker is stripped and apostrophes are doubled. The stored memo
                ' therefore never carries the marker, and an apostrophe typed in the note cannot
                ' end the SQL string early.
                textoLimpo = txtNotas.Text.Replace(ChrW(160), "").Replace("'", "''")
                ' A Contador of 0, the default when no row matches, means no row exists for this
                ' object, type 42 and date. A row is then inserted with the object's next
                ' Contador, and the memo is filled by the UPDATE executed at the end. An empty
                ' note on a new row is stored as an empty string, not Null.
                If LerCampoTabela("ObjectosImagens", "Contador", "IdObjecto=" & idObjecto & " And TipoImagem=" & tipo & " And Data=" & FormataStrData(data, aspas), 0) = 0 Then
                    contador = ProximoNumero("Contador", "ObjectosImagens", 1, "IdObjecto=" & idObjecto, 0, 1)
                    sSQL = "INSERT INTO ObjectosImagens (IdObjecto, TipoImagem, Data, Contador)  VALUES (" & idObjecto & ", " & tipo & ", " & FormataStrData(data, aspas) & ", " & contador & ")"

                    LigacaoFastOLEDB.FastExecNonQuery(sSQL)

                    sSQL = "UPDATE ObjectosImagens SET ObjectosImagens.Memo='" & textoLimpo & "' WHERE IdObjecto=" & idObjecto & " And TipoImagem=" & tipo & " And Data=" & FormataStrData(data, aspas)

                ElseIf txtNotas.Text = "" Then
                    ' Clearing an existing note stores Null. The test uses the raw text, so a note
                    ' holding only ChrW(160) is saved as an empty string rather than Null.
                    sSQL = "UPDATE ObjectosImagens SET ObjectosImagens.Memo = Null WHERE IdObjecto=" & idObjecto & " And TipoImagem=" & tipo & " And Data=" & FormataStrData(data, aspas)
                Else
                    sSQL = "UPDATE ObjectosImagens SET ObjectosImagens.Memo='" & textoLimpo & "' WHERE IdObjecto=" & idObjecto & " And TipoImagem=" & tipo & " And Data=" & FormataStrData(data, aspas)
                End If

                LigacaoFastOLEDB.FastExecNonQuery(sSQL)
            End If
        Catch ex As Exception
            ' Failures here are only logged, and the user sees no message.
            RegistaErro(0, "txtNotas_TextChanged ", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Saves an attached file. txtNotas_TextChanged is a change event, so it runs earlier in the
    ''' same postback and the note text is already written when this handler runs.
    ''' </summary>
    Protected Sub lnkGravarNotas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lnkGravarNotas.Click
        Dim dadosObj As New DataTable
        Dim data As Date
        Dim idObjecto As Long
        Dim tipoImagem As Integer
        Dim folder As String
        Dim filename As String
        Dim path As String
        Dim sSQL(6) As String
        tipoImagem = 42
        Try
            idObjecto = CLng(lblAccao.Text.Split(";"c)(5))

            ' No upload happens unless lblAccao index 5 holds an object and a file was chosen. The
            ' panel still closes and the grid still reloads.
            If idObjecto > 0 And FileUploadFaltas.FileName <> "" Then
                data = CDate(lblAccao.Text.Split(";"c)(2))

                'lê o ficheiro para a diretoria acessivel á Base dados
                filename = System.IO.Path.GetFileName(FileUploadFaltas.PostedFile.FileName)
                folder = System.IO.Path.GetTempPath()
                ' GetFileName keeps only the base name of the client path. The file is written to
                ' the server temp folder because UploadObjectosImagens reads it from a path.
                FileUploadFaltas.SaveAs(folder & filename)
                path = folder & filename

                'Carrega o Objecto.
                If UploadObjectosImagens(tipoImagem, idObjecto, data, path, "") = False Then
                    lblMsg.ForeColor = Drawing.Color.Blue
                    lblMsg.Text = "não foi possível anexar documento. Verifique permissões do utilizador 'Cronos' no servidor da base de dados"
                    lblMsg.Visible = True
                End If

                ' The temp file is deleted whether the upload succeeded or not.
                ApagarFicheiros(folder, filename)
            End If

            pnlEditNotas.Visible = False
            ' Reloading the grid refreshes the notes column that btnNotas_Click reads.
            CarregaGrelhaFaltasExtrasPonto()

        Catch ex As Exception
            lblMsg.ForeColor = Drawing.Color.Red
            lblMsg.Text = "Erro: " & ex.Message
            lblMsg.Visible = True
        End Try

    End Sub


#End Region

    ''' <summary>
    ''' Clears only the stored document (Imagem) for the key held in lblAccao. The memo text is left
    ''' as it is.
    ''' </summary>
    Protected Sub btnEliminarPdf_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles btnEliminarPdf.Click
        Dim data As Date
        Dim tipo As Integer
        Dim idObjecto As Long
        Dim tipoImagem As Integer = 42
        Dim aspas As String
        Dim sSQL As String
        idObjecto = CLng(lblAccao.Text.Split(";"c)(5))
        data = CDate(lblAccao.Text.Split(";"c)(2))
        tipo = tipoImagem

        If InStr(LerWebConfig("ConnStr"), "sqloledb") Then
            aspas = "'"
        Else
            aspas = "#"
        End If

        sSQL = "UPDATE ObjectosImagens SET ObjectosImagens.Imagem=Null WHERE IdObjecto=" & idObjecto & " And TipoImagem=" & tipo & " And Data=" & FormataStrData(data, aspas)

        LigacaoFastOLEDB.FastExecNonQuery(sSQL)

        btnEliminarPdf.Visible = False
    End Sub

End Class
