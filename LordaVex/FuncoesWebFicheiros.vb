Imports System.IO
Imports LordaVex.DAL.OLEDB

Namespace LordaVex

    ''' <summary>Objects (Objectos) and the notes and files attached to them (ObjectosImagens, one row per object, type and date).</summary>
    Partial Public Module FuncoesWeb

        ' TipoObjecto of the object that holds an employee's notes.
        Private Const FCH_OBJ_EMPREGADOS As Integer = 1

        ''' <summary>Makes an object of type intTipoObjecto named strDescricao and, with blnAssociar, sets it as IdObjecto of the
        ''' rows of strTabela Where strCriterio; its IdObjecto, 0 when it could not be made.</summary>
        Public Function CriaObjecto(ByVal intTipoObjecto As Integer, ByVal strDescricao As String, ByVal strTabela As String, ByVal strCriterio As String, ByVal strObservacoes As String, ByVal lngNumeroEmpregado As Long, ByVal blnAssociar As Boolean) As Long
            Dim lngIdObjecto As Long = ProximoNumero("IdObjecto", "Objectos")
            If FastExecNonQuery("Insert Into Objectos (IdObjecto, Descricao, TipoObjecto) Values (?, ?, ?)", lngIdObjecto, strDescricao, intTipoObjecto) <= 0 Then Return 0
            If blnAssociar Then FastExecNonQuery("Update " & strTabela & " Set IdObjecto = ? Where " & strCriterio, lngIdObjecto)
            Return lngIdObjecto
        End Function

        ''' <summary>The employee's object (Pessoal.IdObjecto), made (named after the employee) when there is none.</summary>
        Public Function CriarOjectoEmpregados(ByVal lngNumeroEmpregado As Long) As Long
            Dim pessoa As DataTable = FastExecReader("Select IdObjecto, Nome From Pessoal Where NumeroEmpregado = ?", lngNumeroEmpregado)
            If pessoa.Rows.Count = 0 Then Return 0
            If Val(pessoa.Rows(0)("IdObjecto") & "") <> 0 Then Return CLng(pessoa.Rows(0)("IdObjecto"))
            Return CriaObjecto(FCH_OBJ_EMPREGADOS, pessoa.Rows(0)("Nome") & "", "Pessoal", "NumeroEmpregado = " & lngNumeroEmpregado, "", lngNumeroEmpregado, True)
        End Function

        ''' <summary>The folder of a client's file name ("C:\Docs\a.pdf" gives "C:\Docs"); "" when it has none.</summary>
        Public Function verPath(ByVal strFicheiro As String) As String
            Return Left(strFicheiro, Math.Max(InStrRev(strFicheiro, "\") - 1, 0))
        End Function

        ''' <summary>Stores the file strCaminhoFicheiro (and strMemo when given) as the attachment of object lngIdObjecto, type
        ''' intTipoObjecto, date dtData, in place of any earlier one; False when it could not.</summary>
        Public Function UploadObjectosImagens(ByVal intTipoObjecto As Integer, ByVal lngIdObjecto As Long, ByVal dtData As Date, ByVal strCaminhoFicheiro As String, ByVal strMemo As String) As Boolean
            Try
                Dim bytFicheiro As Byte() = File.ReadAllBytes(strCaminhoFicheiro), strNome As String = Path.GetFileName(strCaminhoFicheiro)
                If FastExecNonQuery("Update ObjectosImagens Set Imagem = ?, NomeFicheiro = ? Where IdObjecto = ? And TipoImagem = ? And Data = ?", bytFicheiro, strNome, lngIdObjecto, intTipoObjecto, dtData) <= 0 Then
                    Dim lngContador As Long = Val(FastExecScalar("Select Max(Contador) From ObjectosImagens Where IdObjecto = ?", lngIdObjecto) & "") + 1
                    If FastExecNonQuery("Insert Into ObjectosImagens (IdObjecto, Contador, TipoImagem, Data, Imagem, NomeFicheiro) Values (?, ?, ?, ?, ?, ?)", lngIdObjecto, lngContador, intTipoObjecto, dtData, bytFicheiro, strNome) <= 0 Then Return False
                End If
                If strMemo <> "" Then FastExecNonQuery("Update ObjectosImagens Set Memo = ? Where IdObjecto = ? And TipoImagem = ? And Data = ?", strMemo, lngIdObjecto, intTipoObjecto, dtData)
                Return True
            Catch ex As IOException
                Return False
            End Try
        End Function

        ''' <summary>Deletes the file strPasta & strFicheiro (nothing when it is not there).</summary>
        Public Sub ApagarFicheiros(ByVal strPasta As String, ByVal strFicheiro As String)
            File.Delete(strPasta & strFicheiro)
        End Sub

        ''' <summary>Sends the file attached to object lngIdObjecto, type intTipoObjecto, date dtData to the browser as the answer
        ''' (nothing when there is none).</summary>
        Public Sub LerFicheiroObjectosImagens(ByVal intTipoObjecto As Integer, ByVal lngIdObjecto As Long, ByVal dtData As Date)
            Dim anexo As DataTable = FastExecReader("Select Imagem, NomeFicheiro From ObjectosImagens Where IdObjecto = ? And TipoImagem = ? And Data = ? And Not Imagem Is Null", lngIdObjecto, intTipoObjecto, dtData)
            If anexo.Rows.Count = 0 Then Return
            Dim strNome As String = anexo.Rows(0)("NomeFicheiro") & ""
            If strNome = "" Then strNome = "documento.pdf"
            Dim resposta As HttpResponse = HttpContext.Current.Response
            resposta.Clear()
            resposta.ContentType = MimeMapping.GetMimeMapping(strNome)
            resposta.AddHeader("Content-Disposition", "inline; filename=""" & strNome & """")
            resposta.BinaryWrite(CType(anexo.Rows(0)("Imagem"), Byte()))
            resposta.End()
        End Sub

        ''' <summary>The document of an absence or overtime (type intTipoHora, object, start date): as LerFicheiroObjectosImagens.</summary>
        Public Sub LerFicheiroJustificacaoFaltaExtra(ByVal intTipoHora As Integer, ByVal lngIdObjecto As Long, ByVal dtData As Date)
            LerFicheiroObjectosImagens(intTipoHora, lngIdObjecto, dtData)
        End Sub

        ''' <summary>The note (Memo) of object lngIdObjecto on dtData of type intTipoObjecto (0: any), followed by ChrW(160) when a
        ''' file is attached; "" when there is none.</summary>
        Public Function NotaObjectosImagens_Memo(ByVal lngIdObjecto As Long, ByVal dtData As Date, ByVal intTipoObjecto As Integer) As String
            Dim nota As DataTable = FastExecReader("Select Memo, Case When Imagem Is Null Then 0 Else 1 End As Anexo From ObjectosImagens Where IdObjecto = ? And Data = ? And (TipoImagem = ? Or 0 = ?) Order By Contador", lngIdObjecto, dtData, intTipoObjecto, intTipoObjecto)
            If nota.Rows.Count = 0 Then Return ""
            Return nota.Rows(0)("Memo") & If(Val(nota.Rows(0)("Anexo") & "") = 1, ChrW(160), "")
        End Function

    End Module

End Namespace
