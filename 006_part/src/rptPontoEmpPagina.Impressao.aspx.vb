' Prints an employee time report, one sheet per employee. It builds an SQL list of absence codes
' of type 4 in a class-level field, reads the report SQL, and queries its distinct employee
' numbers. It then renders a header and grid for each employee. ValidarstrSql narrows a report
' query to one employee.
Imports System.Data
Imports System.Data.OleDb
Imports LordaVex

Partial Class relatorios_rptPontoEmpPagina
	Inherits System.Web.UI.Page

#Region " Carrega a grelha e o cabeçalho "

	Protected Sub Imprimir()

		Dim rsFaltasCompensacao As New DataTable

		Dim rsGeral As New DataTable

		Dim i As Integer

		rsFaltasCompensacao = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader("Select CodigoFalta From Faltas Where TipoFalta=4")

		For i = 0 To rsFaltasCompensacao.Rows.Count - 1

			strCodigosFaltaCompensacao = strCodigosFaltaCompensacao & IIf(strCodigosFaltaCompensacao = "", "(", ",") & rsFaltasCompensacao.Rows(i).Item(0)

		Next

		If strCodigosFaltaCompensacao <> "" Then
			strCodigosFaltaCompensacao += ")"
		End If

		rsFaltasCompensacao.Clear()

		' nao existem faltas de compensação
		If strCodigosFaltaCompensacao = "" Then
			blnOcultarAcumuladoBH = True
		End If

		Dim lngCampoIdEmpregado As Long

		Dim strSqlGeral As String = Relatorios.LerSQL()

		If blnOcultarKmViaturaPropria = True Then
			strSqlGeral = strSqlGeral.Replace(", Km", "").Replace(", Null As Km", "")
		End If

		' The SQL must contain "Order By". Everything before it becomes a subquery that yields
		' each non-null employee number once.
		Dim strSelect As String = Mid(strSqlGeral, 1, InStr(strSqlGeral, "Order By") - 1)
		strSelect = "Select [Núm] From (" & strSelect & ") As PP"
		strSelect = strSelect & " Where [Núm] Is Not Null Group By [Núm] Order By [Núm]"

		rsGeral = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSelect)

		i = 0
		While i < rsGeral.Rows.Count

			lngCampoIdEmpregado = rsGeral.Rows(i).Item("Núm")

			' Employees 1–96 use sheet i+1 and are rendered with the 97 routines, followed by
			' Folha(97). Employees 97–100 each use their own routines, and any beyond 100 are
			' skipped.
			If i + 1 <= 96 Then

				Folha(i + 1)
				Cabecalho97()
				CarregaGrelha97(lngCampoIdEmpregado, strSqlGeral)
				Folha(97)

			ElseIf i + 1 = 97 Then

				Cabecalho97()
				CarregaGrelha97(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 98 Then

				Cabecalho98()
				CarregaGrelha98(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 99 Then

				Cabecalho99()
				CarregaGrelha99(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 100 Then

				Cabecalho100()
				CarregaGrelha100(lngCampoIdEmpregado, strSqlGeral)

			End If

			i = i + 1

		End While

		rsFaltasCompensacao.Clear()

	End Sub

	Public Function ValidarstrSql(ByVal strSql As String, ByVal lngNumeroEmpregado As Long) As String

		Dim strSqlAux As String
		Dim strOrderBy As String = ""

		strSqlAux = strSql

		' Retira o Order By
		If InStr(strSqlAux, "Order By NumeroEmpregado2") > 0 Then
			strOrderBy = Mid(strSqlAux, InStr(strSqlAux, "Order By NumeroEmpregado2") - 1)
		ElseIf InStr(strSqlAux, "Order By [Núm], Data") > 0 Then
			strOrderBy = Mid(strSqlAux, InStr(strSqlAux, "Order By [Núm], Data") - 1)
		ElseIf InStr(strSqlAux, "Order By qryPontoRefCruzada.NumeroEmpregado, qryPontoRefCruzada.Data") > 0 Then
			strOrderBy = Mid(strSqlAux, InStr(strSqlAux, "Order By qryPontoRefCruzada.NumeroEmpregado, qryPontoRefCruzada.Data") - 1)
		End If

		If strOrderBy <> "" And InStr(strSqlAux, strOrderBy) <> 0 Then
			strSqlAux = Mid(strSqlAux, 1, InStr(strSqlAux, strOrderBy) - 1)
		End If

		strSqlAux = "Select * From (" & strSqlAux & ") As PP"
		' For employee 42 this appends "Where NumeroEmpregado2=42" ahead of the fixed ordering.
		strSqlAux = strSqlAux & " Where NumeroEmpregado2=" & lngNumeroEmpregado & " Order By NumeroEmpregado2, Data2, Tipo"

		Return strSqlAux

	End Function

#End Region

End Class
