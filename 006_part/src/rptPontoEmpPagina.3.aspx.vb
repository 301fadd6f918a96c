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

			' The field starts as Nothing, and VB's = treats Nothing as equal to "", so the first
			' code opens the list with "(". For codes 3, 7 and 12 the result is "(3,7,12)". Codes
			' are joined unquoted, so the list is only valid SQL for numeric codes.
			strCodigosFaltaCompensacao = strCodigosFaltaCompensacao & IIf(strCodigosFaltaCompensacao = "", "(", ",") & rsFaltasCompensacao.Rows(i).Item(0)

		Next

		If strCodigosFaltaCompensacao <> "" Then
			strCodigosFaltaCompensacao += ")"
		End If

		rsFaltasCompensacao.Clear()

		' nao existem faltas de compensação
		If strCodigosFaltaCompensacao = "" Then
			' This flag is only ever set to True here. A False value must come from the field's
			' default or be set elsewhere.
			blnOcultarAcumuladoBH = True
		End If

		Dim lngCampoIdEmpregado As Long

		Dim strSqlGeral As String = Relatorios.LerSQL()

		' blnOcultarKmViaturaPropria must be set before Imprimir runs, because only this point
		' reads it.
		If blnOcultarKmViaturaPropria = True Then
			' This runs before the employee list is built, so the list query and every
			' per-employee grid use the SQL without the Km column. Both the real column and its
			' Null placeholder are removed.
			strSqlGeral = strSqlGeral.Replace(", Km", "").Replace(", Null As Km", "")
		End If

		' Everything before the first "Order By" is kept. InStr is case-sensitive here, so LerSQL
		' must return that exact spelling, or Mid gets a length of -1 and throws.
		Dim strSelect As String = Mid(strSqlGeral, 1, InStr(strSqlGeral, "Order By") - 1)
		strSelect = "Select [Núm] From (" & strSelect & ") As PP"
		strSelect = strSelect & " Where [Núm] Is Not Null Group By [Núm] Order By [Núm]"

		rsGeral = DAL.OLEDB.LigacaoFastOLEDB.FastExecReader(strSelect)

		i = 0
		' Rows past the hundredth are still looped over but match no branch, so those employees
		' get no header or grid.
		While i < rsGeral.Rows.Count

			lngCampoIdEmpregado = rsGeral.Rows(i).Item("Núm")

			' i is zero-based, so i + 1 is the one-based slot number.
			If i + 1 = 1 Then

				Cabecalho1()
				CarregaGrelha1(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 2 Then

				Cabecalho2()
				CarregaGrelha2(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 3 Then

				Cabecalho3()
				CarregaGrelha3(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 4 Then

				Cabecalho4()
				CarregaGrelha4(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 5 Then

				Cabecalho5()
				CarregaGrelha5(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 6 Then

				Cabecalho6()
				CarregaGrelha6(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 7 Then

				Cabecalho7()
				CarregaGrelha7(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 8 Then

				Cabecalho8()
				CarregaGrelha8(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 9 Then

				Cabecalho9()
				CarregaGrelha9(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 10 Then

				Cabecalho10()
				CarregaGrelha10(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 11 Then

				Cabecalho11()
				CarregaGrelha11(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 12 Then

				Cabecalho12()
				CarregaGrelha12(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 13 Then

				Cabecalho13()
				CarregaGrelha13(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 14 Then

				Cabecalho14()
				CarregaGrelha14(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 15 Then

				Cabecalho15()
				CarregaGrelha15(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 16 Then

				Cabecalho16()
				CarregaGrelha16(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 17 Then

				Cabecalho17()
				CarregaGrelha17(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 18 Then

				Cabecalho18()
				CarregaGrelha18(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 19 Then

				Cabecalho19()
				CarregaGrelha19(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 20 Then

				Cabecalho20()
				CarregaGrelha20(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 21 Then

				Cabecalho21()
				CarregaGrelha21(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 22 Then

				Cabecalho22()
				CarregaGrelha22(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 23 Then

				Cabecalho23()
				CarregaGrelha23(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 24 Then

				Cabecalho24()
				CarregaGrelha24(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 25 Then

				Cabecalho25()
				CarregaGrelha25(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 26 Then

				Cabecalho26()
				CarregaGrelha26(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 27 Then

				Cabecalho27()
				CarregaGrelha27(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 28 Then

				Cabecalho28()
				CarregaGrelha28(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 29 Then

				Cabecalho29()
				CarregaGrelha29(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 30 Then

				Cabecalho30()
				CarregaGrelha30(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 31 Then

				Cabecalho31()
				CarregaGrelha31(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 32 Then

				Cabecalho32()
				CarregaGrelha32(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 33 Then

				Cabecalho33()
				CarregaGrelha33(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 34 Then

				Cabecalho34()
				CarregaGrelha34(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 35 Then

				Cabecalho35()
				CarregaGrelha35(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 36 Then

				Cabecalho36()
				CarregaGrelha36(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 37 Then

				Cabecalho37()
				CarregaGrelha37(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 38 Then

				Cabecalho38()
				CarregaGrelha38(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 39 Then

				Cabecalho39()
				CarregaGrelha39(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 40 Then

				Cabecalho40()
				CarregaGrelha40(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 41 Then

				Cabecalho41()
				CarregaGrelha41(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 42 Then

				Cabecalho42()
				CarregaGrelha42(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 43 Then

				Cabecalho43()
				CarregaGrelha43(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 44 Then

				Cabecalho44()
				CarregaGrelha44(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 45 Then

				Cabecalho45()
				CarregaGrelha45(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 46 Then

				Cabecalho46()
				CarregaGrelha46(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 47 Then

				Cabecalho47()
				CarregaGrelha47(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 48 Then

				Cabecalho48()
				CarregaGrelha48(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 49 Then

				Cabecalho49()
				CarregaGrelha49(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 50 Then

				Cabecalho50()
				CarregaGrelha50(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 51 Then

				Cabecalho51()
				CarregaGrelha51(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 52 Then

				Cabecalho52()
				CarregaGrelha52(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 53 Then

				Cabecalho53()
				CarregaGrelha53(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 54 Then

				Cabecalho54()
				CarregaGrelha54(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 55 Then

				Cabecalho55()
				CarregaGrelha55(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 56 Then

				Cabecalho56()
				CarregaGrelha56(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 57 Then

				Cabecalho57()
				CarregaGrelha57(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 58 Then

				Cabecalho58()
				CarregaGrelha58(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 59 Then

				Cabecalho59()
				CarregaGrelha59(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 60 Then

				Cabecalho60()
				CarregaGrelha60(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 61 Then

				Cabecalho61()
				CarregaGrelha61(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 62 Then

				Cabecalho62()
				CarregaGrelha62(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 63 Then

				Cabecalho63()
				CarregaGrelha63(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 64 Then

				Cabecalho64()
				CarregaGrelha64(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 65 Then

				Cabecalho65()
				CarregaGrelha65(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 66 Then

				Cabecalho66()
				CarregaGrelha66(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 67 Then

				Cabecalho67()
				CarregaGrelha67(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 68 Then

				Cabecalho68()
				CarregaGrelha68(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 69 Then

				Cabecalho69()
				CarregaGrelha69(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 70 Then

				Cabecalho70()
				CarregaGrelha70(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 71 Then

				Cabecalho71()
				CarregaGrelha71(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 72 Then

				Cabecalho72()
				CarregaGrelha72(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 73 Then

				Cabecalho73()
				CarregaGrelha73(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 74 Then

				Cabecalho74()
				CarregaGrelha74(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 75 Then

				Cabecalho75()
				CarregaGrelha75(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 76 Then

				Cabecalho76()
				CarregaGrelha76(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 77 Then

				Cabecalho77()
				CarregaGrelha77(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 78 Then

				Cabecalho78()
				CarregaGrelha78(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 79 Then

				Cabecalho79()
				CarregaGrelha79(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 80 Then

				Cabecalho80()
				CarregaGrelha80(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 81 Then

				Cabecalho81()
				CarregaGrelha81(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 82 Then

				Cabecalho82()
				CarregaGrelha82(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 83 Then

				Cabecalho83()
				CarregaGrelha83(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 84 Then

				Cabecalho84()
				CarregaGrelha84(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 85 Then

				Cabecalho85()
				CarregaGrelha85(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 86 Then

				Cabecalho86()
				CarregaGrelha86(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 87 Then

				Cabecalho87()
				CarregaGrelha87(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 88 Then

				Cabecalho88()
				CarregaGrelha88(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 89 Then

				Cabecalho89()
				CarregaGrelha89(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 90 Then

				Cabecalho90()
				CarregaGrelha90(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 91 Then

				Cabecalho91()
				CarregaGrelha91(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 92 Then

				Cabecalho92()
				CarregaGrelha92(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 93 Then

				Cabecalho93()
				CarregaGrelha93(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 94 Then

				Cabecalho94()
				CarregaGrelha94(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 95 Then

				Cabecalho95()
				CarregaGrelha95(lngCampoIdEmpregado, strSqlGeral)

			ElseIf i + 1 = 96 Then

				Cabecalho96()
				CarregaGrelha96(lngCampoIdEmpregado, strSqlGeral)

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

	''' <summary>
	''' Takes the full report SQL and returns a query for one employee. It removes a trailing Order
	''' By if it has one of the three known forms, wraps the rest as derived table PP, and filters
	''' on NumeroEmpregado2. The inner select must therefore expose NumeroEmpregado2, Data2 and
	''' Tipo.
	''' </summary>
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
			' The cut is made at the first occurrence of the captured Order By text.
			strSqlAux = Mid(strSqlAux, 1, InStr(strSqlAux, strOrderBy) - 1)
		End If

		strSqlAux = "Select * From (" & strSqlAux & ") As PP"
		' The employee number is concatenated as a number, so no quoting is needed. Sorting by
		' Data2 and Tipo keeps each employee's rows in date order.
		strSqlAux = strSqlAux & " Where NumeroEmpregado2=" & lngNumeroEmpregado & " Order By NumeroEmpregado2, Data2, Tipo"

		Dim myRetorno As String = strSqlAux

		Return myRetorno

	End Function

#End Region

End Class
