' Fills and handles two drop-down lists placed inside rows of a grid: one lists absence and grade
' codes, the other lists confirmation values. Each list is filled once per control and preselects
' the value stored in a text cell of the same row. Cell positions depend on cboVisualizacao: the
' values "5", "6" and "7" use one column layout, and any other value uses a second one. When a
' confirmation changes, the handler runs its checks in order, writes the HorasEmpregado record,
' and reloads the grid through CarregaGrelhaFaltasExtras. Every rejection puts back the previous
' value and explains why in lblMsg.
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports LordaVex.DAL.OLEDB.LigacaoFastOLEDB
Imports LordaVex.FuncoesWeb

Partial Public Class Controlo1CentroCustoCategoria
	Inherits System.Web.UI.Page

#Region "Variáveis"

#End Region

#Region "Drops"

	Protected Sub dropFaltasExtras_Load(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim result As New DataTable
		Dim indexP As Integer
		Dim valorSelecionado As Integer

		Try
			' Load runs on every postback, so a list that already has items is left alone.
			' Refilling it would duplicate the items and lose the user's choice.
			If CType(sender, DropDownList).Items.Count <> 0 Then Exit Sub

			'Preenche a drop
			Dim row As GridViewRow = sender.parent.parent

			' Views 5–7 keep the stored code in cell 15 and the other views keep it in cell 17. An
			' empty cell gives 0, which means nothing is preselected.
			If cboVisualizacao.SelectedValue = "5" Or cboVisualizacao.SelectedValue = "6" Or cboVisualizacao.SelectedValue = "7" Then
				valorSelecionado = CInt(IIf(row.Cells(15).Text <> "", Val(row.Cells(15).Text), 0))
			Else
				valorSelecionado = CInt(IIf(row.Cells(17).Text <> "", Val(row.Cells(17).Text), 0))
			End If

			' The first SELECT supplies the blank entry with code 0. UNION also drops any exact
			' duplicate rows.
			Dim strSQL As String = "Select 0 As Codigo, '' As Descricao " & _
													 "From Faltas " & _
													 "Union SELECT Faltas.CodigoFalta As Codigo, Faltas.Descricao " & _
													 "FROM Faltas " & _
													 "Where Faltas.Web <> 0"

			' Grade rows with Escalao of 1 or more join the same list, so their numbers share the
			' value space with absence codes.
			strSQL += " UNION SELECT EspecialidadesEscaloes.Escalao, EspecialidadesEscaloes.Descricao " & _
							 "FROM EspecialidadesEscaloes " & _
							 "Where EspecialidadesEscaloes.Escalao >= 1 And EspecialidadesEscaloes.Web <> 0"

			result = FastExecReader(strSQL)

			For indexP = 0 To result.Rows.Count - 1
				' The row with an empty description becomes the blank item, with value "0".
				If result.Rows(indexP).Item("Descricao") = "" Then
					CType(sender, DropDownList).Items.Add(New ListItem("", CStr(0)))
				Else
					' The item text is the code, a dash and up to 40 characters of the
					' description, so code 3 with "Doença" shows as "3-Doença".
					CType(sender, DropDownList).Items.Add(New ListItem(result.Rows(indexP).Item("Codigo") & "-" & Left(result.Rows(indexP).Item("Descricao"), 40), result.Rows(indexP).Item("Codigo")))

					' The selection is set through the row's own drop, found in cell 9 or cell 13,
					' and only for a nonzero stored code.
					If Not (valorSelecionado = 0) And valorSelecionado = Val(result.Rows(indexP).Item("Codigo")) Then
						If cboVisualizacao.SelectedValue = "5" Or cboVisualizacao.SelectedValue = "6" Or cboVisualizacao.SelectedValue = "7" Then
							CType(row.Cells(9).FindControl("dropFaltasExtras"), DropDownList).SelectedValue = valorSelecionado
						Else
							CType(row.Cells(13).FindControl("dropFaltasExtras"), DropDownList).SelectedValue = valorSelecionado
						End If
					End If
				End If
			Next
		Catch ex As Exception
			' Errors are shown on the page instead of being raised.
			lblMsg.ForeColor = Drawing.Color.Red
			lblMsg.Text = "Erro: " & ex.Message
			lblMsg.Visible = True
		End Try
	End Sub

	Protected Sub DropConfirmacaoJustificacao_Load(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim result As New DataTable
		Dim indexP As Integer

		' The same guard keeps the list from being rebuilt on postback.
		If CType(sender, DropDownList).Items.Count <> 0 Then Exit Sub

		'Preenche a drop
		Dim row As GridViewRow = sender.parent.parent
		Dim valor As String

		' The stored confirmation is read from the same cell, 8 or 9, that later receives the
		' selection.
		If cboVisualizacao.SelectedValue = "5" Or cboVisualizacao.SelectedValue = "6" Or cboVisualizacao.SelectedValue = "7" Then
			valor = row.Cells(8).Text
		Else
			valor = row.Cells(9).Text
		End If

		' Options come from the characteristic tables of groups with TipoObjecto 46. The leading
		' row with an empty Confirmacao becomes the blank item.
		Dim strSQL As String = "Select '' As Confirmacao, '' As Descricao " & _
          "From Faltas Union SELECT CaracteristicasTipoTabelas.Contador As Confirmacao, " & _
          "CaracteristicasTipoTabelas.Descricao FROM (CaracteristicasGrupos INNER JOIN " & _
          "CaracteristicasTipo ON CaracteristicasGrupos.Codigo = CaracteristicasTipo.Grupo) " & _
          "INNER JOIN CaracteristicasTipoTabelas ON CaracteristicasTipo.CodigoCaracteristica = " & _
					"CaracteristicasTipoTabelas.CodigoCaracteristica Where CaracteristicasGrupos.TipoObjecto = 46 " & _
					"ORDER BY Confirmacao"

		result = FastExecReader(strSQL)

		For indexP = 0 To result.Rows.Count - 1
			If result.Rows(indexP).Item("Descricao") = "" Then
				CType(sender, DropDownList).Items.Add(New ListItem("", ""))
			Else
				CType(sender, DropDownList).Items.Add(New ListItem(result.Rows(indexP).Item("Confirmacao") & "-" & Left(result.Rows(indexP).Item("Descricao"), 40), result.Rows(indexP).Item("Confirmacao")))

				' The match is a text comparison, so the cell must hold exactly the Contador text,
				' for example "2". An empty cell never preselects anything.
				If valor <> "" AndAlso CStr(result.Rows(indexP).Item("Confirmacao")) = valor Then
					If cboVisualizacao.SelectedValue = "5" Or cboVisualizacao.SelectedValue = "6" Or cboVisualizacao.SelectedValue = "7" Then
						CType(row.Cells(8).FindControl("DropConfirmacao"), DropDownList).SelectedValue = valor
					Else
						CType(row.Cells(9).FindControl("DropConfirmacao"), DropDownList).SelectedValue = valor
					End If
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' There is no Load guard here. Every change goes through the checks below before anything is
	''' written.
	''' </summary>
	Protected Sub DropConfirmacaoJustificacao_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim mensagem As String = ""

		Try
			Dim rowFalta As GridViewRow = sender.parent.parent
			Dim numEmpregado As Long = Val(lblNumeroEmpregado.Text)
			Dim delimitador As String

			' Date literals are quoted with ' when the connection string contains sqloledb, and
			' with # otherwise.
			If InStr(LerWebConfig("ConnStr"), "sqloledb") Then
				delimitador = "'"
			Else
				delimitador = "#"
			End If

			Dim dataInicio As String
			Dim valorAnterior As String
			Dim dataInicioFalta As String

			If cboVisualizacao.SelectedValue = "5" Or cboVisualizacao.SelectedValue = "6" Or cboVisualizacao.SelectedValue = "7" Then
				' This date uses the first 10 characters of the cell and always the # form. It is
				' used only for the month check.
				dataInicioFalta = FormataStrData(Left(CType(CType(sender, DropDownList).Parent.Parent, GridViewRow).Cells(23).Text, 10), "#")
				dataInicio = FormataStrData(CType(CType(sender, DropDownList).Parent.Parent, GridViewRow).Cells(20).Text, delimitador)
				' The grid renders empty cells as &nbsp;, so that text is removed to get a usable
				' previous value.
				valorAnterior = CType(CType(sender, DropDownList).Parent.Parent, GridViewRow).Cells(8).Text.Replace("&nbsp;", "")
			Else
				dataInicioFalta = FormataStrData(Left(CType(CType(sender, DropDownList).Parent.Parent, GridViewRow).Cells(4).Text, 10), "#")
				dataInicio = FormataStrData(CType(CType(sender, DropDownList).Parent.Parent, GridViewRow).Cells(22).Text, delimitador)
				valorAnterior = CType(CType(sender, DropDownList).Parent.Parent, GridViewRow).Cells(9).Text.Replace("&nbsp;", "")
			End If

			' The same date is passed as both bounds. A result of 2 means the month is closed.
			If ValidaMesAberto(dataInicioFalta, dataInicioFalta, mensagem) = 2 Then
				lblMsg.ForeColor = Drawing.Color.Blue
				lblMsg.Text = "Não pode alterar dados em meses fechados."
				lblMsg.Visible = True
				CType(sender, DropDownList).SelectedValue = valorAnterior
				Exit Sub
			End If

			' This reads the absence code of the TipoHora 1 record for this employee and start
			' time. If no record exists, the default "0" is returned.
			Dim codigoFalta As Integer = CInt(LerCampoTabela("HorasEmpregado", "CodigoFalta", "TipoHora=1 And CodigoFalta>=0 And NumeroEmpregado=" & numEmpregado & " And DataInicio=" & dataInicio, "0"))

			' Code 0 means an unjustified absence or no record at all.
			If codigoFalta = 0 Then
				lblMsg.ForeColor = Drawing.Color.Blue
				lblMsg.Text = "Só pode confirmar faltas justificadas."
				lblMsg.Visible = True
				CType(sender, DropDownList).SelectedValue = valorAnterior
				Exit Sub
			End If

			' Users cannot confirm their own absences.
			If numEmpregado = login.NumeroEmpregado Then
				lblMsg.Text = "Confirmação não autorizada."
				lblMsg.Visible = True
				CType(sender, DropDownList).SelectedValue = valorAnterior
				Exit Sub
			End If

			' The blank item has value "", which Val turns into 0, meaning the confirmation is
			' being cleared.
			Dim indexSelecionado As Integer = Val(CType(sender, DropDownList).SelectedValue)

			' Clearing (0) checks permission against the code being removed. Any other choice
			' checks the new code. Either way a user who is not an administrator must hold that code in strValor.
			If Not permissoesFaltas.utilizadorAdministrador AndAlso IIf(indexSelecionado = 0, InStr(permissoesFaltas.strValor, valorAnterior) = 0, InStr(permissoesFaltas.strValor, indexSelecionado) = 0) Then
				lblMsg.ForeColor = Drawing.Color.Blue
				lblMsg.Text = "Confirmação não autorizada." & IIf(permissoesFaltas.strValor = "", "", " códigos autorizados: " & permissoesFaltas.strValor)
				lblMsg.Visible = True
				CType(sender, DropDownList).SelectedValue = valorAnterior
				Exit Sub
			Else
				' Codes for which FaltaAutomatica returns true are refused.
				If FaltaAutomatica(codigoFalta, False) Then
					lblMsg.ForeColor = Drawing.Color.Blue
					lblMsg.Text = "Não pode confirmar o código de falta '" & codigoFalta & "'. (Código processado pela aplicação.)"
					lblMsg.Visible = True
					CType(sender, DropDownList).SelectedValue = valorAnterior
					Exit Sub
				Else
					Dim strSQL As String

					' Clearing writes ConfirmacaoFalta Null and Validado 0. Choosing 3 writes
					' ConfirmacaoFalta 3 and Validado -1. Both cases also record who made the
					' change and when.
					strSQL = "UPDATE HorasEmpregado SET HorasEmpregado.ConfirmacaoFalta=" & _
										IIf(indexSelecionado = 0, "Null", indexSelecionado) & "," & _
									 " Validado= " & IIf(indexSelecionado = 0, 0, -1) & ", RegistadoPor=" & _
										login.NumeroEmpregado & ", RegistadoEm='" & DataInglesaString(Now) & "'" & _
									 " WHERE HorasEmpregado.TipoHora=1 And HorasEmpregado.NumeroEmpregado=" & _
										numEmpregado & " And HorasEmpregado.DataInicio=" & dataInicio

					FastExecNonQuery(strSQL)

					' The grid is reloaded so it shows the stored values.
					CarregaGrelhaFaltasExtras()
				End If
			End If

		Catch ex As Exception
			' A failure in any step, including the update, ends up in this message.
			lblMsg.ForeColor = Drawing.Color.Red
			lblMsg.Text = "Erro: " & ex.Message
			lblMsg.Visible = True
		End Try
	End Sub

#End Region

End Class
