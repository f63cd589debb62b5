' Makes sure the SQL Server objects this form depends on exist, and handles two list-switch radio
' buttons and the colouring of the supplier grid. Sprawdz_Tabele looks up each object name in
' sys.objects and creates the object only when no row comes back. It builds each CREATE statement
' as a string and runs it through Tabela_WykonajPolecenie. The order matters: JK_Dostepne_Dostawy2
' selects from JK_Dostepne_Dostawy and calls JK_ATR_Data_to_String, so both must exist before it
' is created. The two radio handlers share the _load flag so that reverting one button does not
' trigger the other button's prompt.
Imports JK_Bibliotekax_4

Partial Public Class Form1
    Inherits JK_Bibliotekax_4.Form_Pusta


    ''' <summary>
    ''' Each object is created only if it is missing, so running this again on a prepared database
    ''' just issues four sys.objects lookups. An object that already exists is never altered. A
    ''' change to any SQL text below therefore reaches only databases where that object is still
    ''' absent, and existing databases keep the old definition.
    ''' </summary>
    Private Sub Sprawdz_Tabele()

        Dim Tabela As DataTable
        Dim SQL As String

        ' OBJECT_ID yields NULL for an unknown name, and comparing object_id with NULL matches no
        ' row. An empty result therefore means the function has not been created yet.
        Tabela = Tabela_Select("*", "sys.objects", "object_id = OBJECT_ID(N'[dbo].[JK_Dostepne_Dostawy]') ", "", False, 0)

        If Tabela.Rows.Count = 0 Then


            ' The same SQL variable accumulates every statement, so it is reset to empty before
            ' each block is built.
            SQL = ""

            ' This is an inline table-valued function returning one row per distinct Tsd_TrsIdDost
            ' for the given @TwrId and @MagId. It combines two row sources with UNION ALL and
            ' groups the result. In the second source, @CzyBuforBezDostaw is matched against
            ' A.TrS_TrEId.
            SQL = SQL & " create  FUNCTION [dbo].[JK_Dostepne_Dostawy](@TwrId INT, @MagId INT,   @CzyBuforBezDostaw INT)" & vbNewLine
            SQL = SQL & " RETURNS TABLE with encryption" & vbNewLine
            SQL = SQL & " AS" & vbNewLine
            SQL = SQL & " Return" & vbNewLine
            ' The outer query collapses rows that share a Tsd_TrsIdDost into one row. Quantities
            ' are summed, while every other column takes MAX, so where the sources disagree the
            ' larger value is shown. For example, 5 from the first source and 3 from the second
            ' for the same Tsd_TrsIdDost give Tsd_IloscDostepna = 8.
            SQL = SQL & " (  select max(z.Tsd_TrsIdDost) as Tsd_TrsIdDost, max(z.Tsd_NumerPelny) as Tsd_NumerPelny,max(z.Tsd_NumerObcy) as Tsd_NumerObcy," & vbNewLine
            SQL = SQL & "          max(z.Tsd_DataOpe) as Tsd_DataOpe,max(z.Tsd_Dostawca) as Tsd_Dostawca,sum(z.Tsd_IloscDostepna) as Tsd_IloscDostepna, max(z.Tsd_Wartosc) as Tsd_Wartosc," & vbNewLine
            SQL = SQL & " 		 max(z.Tsd_Cecha1_DeAId ) as Tsd_Cecha1_DeAId ,max(z.Tsd_Cecha1_Format) as Tsd_Cecha1_Format, max(z.Tsd_Cecha1_Kod) as Tsd_Cecha1_Kod,max(z.Tsd_Cecha1_Wartosc) as Tsd_Cecha1_Wartosc," & vbNewLine
            SQL = SQL & "          max(z.Tsd_Cecha2_DeAId) as Tsd_Cecha2_DeAId,max(z.Tsd_Cecha2_Format) as Tsd_Cecha2_Format,max(z.Tsd_Cecha2_Kod) as Tsd_Cecha2_Kod, max(z.Tsd_Cecha2_Wartosc) as Tsd_Cecha2_Wartosc," & vbNewLine
            SQL = SQL & "          max(z.Tsd_Cecha3_DeAId) as Tsd_Cecha3_DeAId,max(z.Tsd_Cecha3_Format) as Tsd_Cecha3_Format,max(z.Tsd_Cecha3_Kod) as Tsd_Cecha3_Kod,max(z.Tsd_Cecha3_Wartosc) as Tsd_Cecha3_Wartosc," & vbNewLine
            SQL = SQL & "          max(z.Tsd_Cecha4_DeAId) as Tsd_Cecha4_DeAId,max(z.Tsd_Cecha4_Format) as Tsd_Cecha4_Format,max(z.Tsd_Cecha4_Kod) as Tsd_Cecha4_Kod,max(z.Tsd_Cecha4_Wartosc) as Tsd_Cecha4_Wartosc," & vbNewLine
            SQL = SQL & "          max(z.Tsd_Cecha5_DeAId) as Tsd_Cecha5_DeAId,max(z.Tsd_Cecha5_Format) as Tsd_Cecha5_Format,max(z.Tsd_Cecha5_Kod) as Tsd_Cecha5_Kod,max(z.Tsd_Cecha5_Wartosc) as Tsd_Cecha5_Wartosc," & vbNewLine
            SQL = SQL & "          max(z.Tsd_Cecha6_DeAId) as Tsd_Cecha6_DeAId,max(z.Tsd_Cecha6_Format) as Tsd_Cecha6_Format,max(z.Tsd_Cecha6_Kod) as Tsd_Cecha6_Kod,max(z.Tsd_Cecha6_Wartosc) as Tsd_Cecha6_Wartosc," & vbNewLine
            SQL = SQL & "          max(z.Tsd_Cecha7_DeAId) as Tsd_Cecha7_DeAId,max(z.Tsd_Cecha7_Format) as Tsd_Cecha7_Format,max(z.Tsd_Cecha7_Kod) as Tsd_Cecha7_Kod,max(z.Tsd_Cecha7_Wartosc) as Tsd_Cecha7_Wartosc," & vbNewLine
            SQL = SQL & "          max(z.Tsd_Cecha8_DeAId) as Tsd_Cecha8_DeAId,max(z.Tsd_Cecha8_Format) as Tsd_Cecha8_Format,max(z.Tsd_Cecha8_Kod) as Tsd_Cecha8_Kod,max(z.Tsd_Cecha8_Wartosc) as Tsd_Cecha8_Wartosc," & vbNewLine
            SQL = SQL & "          max(z.Tsd_Cecha9_DeAId) as Tsd_Cecha9_DeAId,max(z.Tsd_Cecha9_Format) as Tsd_Cecha9_Format,max(z.Tsd_Cecha9_Kod) as Tsd_Cecha9_Kod,max(z.Tsd_Cecha9_Wartosc) as Tsd_Cecha9_Wartosc," & vbNewLine
            SQL = SQL & "          max(z.Tsd_Cecha10_DeAId) as Tsd_Cecha10_DeAId,max(z.Tsd_Cecha10_Format) as Tsd_Cecha10_Format,max(z.Tsd_Cecha10_Kod) as Tsd_Cecha10_Kod,max(z.Tsd_Cecha10_Wartosc) as  Tsd_Cecha10_Wartosc" & vbNewLine
            ' The first source reads CDN.TwrZasoby rows. Missing header data falls back: the
            ' number becomes 'Dokument usunięty', the external number and supplier become empty
            ' strings, and the date falls back to TwZ_Data. Tsd_Wartosc is the unit value rounded
            ' to 4 places; for example, a value of 10 over a quantity of 3 gives 3.3333.
            SQL = SQL & "    from (SELECT  Twz_TrSIdDost AS Tsd_TrsIdDost, ISNULL(TrN_NumerPelny,'Dokument usunięty') AS Tsd_NumerPelny,ISNULL(TrN_NumerObcy,'') AS Tsd_NumerObcy,ISNULL(TrN_DataOpe,TwZ_Data) AS Tsd_DataOpe,ISNULL(TrN_PodNazwa1,'') AS Tsd_Dostawca,Twz_Ilosc AS  Tsd_IloscDostepna,ROUND(Twz_Wartosc/Twz_Ilosc,4) AS  Tsd_Wartosc," & vbNewLine
            SQL = SQL & "          TsC_Cecha1_DeAId AS Tsd_Cecha1_DeAId,TsC_Cecha1_Format AS Tsd_Cecha1_Format,TsC_Cecha1_Kod AS Tsd_Cecha1_Kod,TsC_Cecha1_Wartosc AS Tsd_Cecha1_Wartosc," & vbNewLine
            SQL = SQL & "          TsC_Cecha2_DeAId AS Tsd_Cecha2_DeAId,TsC_Cecha2_Format AS Tsd_Cecha2_Format,TsC_Cecha2_Kod AS Tsd_Cecha2_Kod,TsC_Cecha2_Wartosc AS Tsd_Cecha2_Wartosc," & vbNewLine
            SQL = SQL & "          TsC_Cecha3_DeAId AS Tsd_Cecha3_DeAId,TsC_Cecha3_Format AS Tsd_Cecha3_Format,TsC_Cecha3_Kod AS Tsd_Cecha3_Kod,TsC_Cecha3_Wartosc AS Tsd_Cecha3_Wartosc," & vbNewLine
            SQL = SQL & "          TsC_Cecha4_DeAId AS Tsd_Cecha4_DeAId,TsC_Cecha4_Format AS Tsd_Cecha4_Format,TsC_Cecha4_Kod AS Tsd_Cecha4_Kod,TsC_Cecha4_Wartosc AS Tsd_Cecha4_Wartosc," & vbNewLine
            SQL = SQL & "          TsC_Cecha5_DeAId AS Tsd_Cecha5_DeAId,TsC_Cecha5_Format AS Tsd_Cecha5_Format,TsC_Cecha5_Kod AS Tsd_Cecha5_Kod,TsC_Cecha5_Wartosc AS Tsd_Cecha5_Wartosc," & vbNewLine
            SQL = SQL & " 		 TsC_Cecha6_DeAId AS Tsd_Cecha6_DeAId,TsC_Cecha6_Format AS Tsd_Cecha6_Format,TsC_Cecha6_Kod AS Tsd_Cecha6_Kod,TsC_Cecha6_Wartosc AS Tsd_Cecha6_Wartosc," & vbNewLine
            SQL = SQL & " 		 TsC_Cecha7_DeAId AS Tsd_Cecha7_DeAId,TsC_Cecha7_Format AS Tsd_Cecha7_Format,TsC_Cecha7_Kod AS Tsd_Cecha7_Kod,TsC_Cecha7_Wartosc AS Tsd_Cecha7_Wartosc," & vbNewLine
            SQL = SQL & " 		 TsC_Cecha8_DeAId AS Tsd_Cecha8_DeAId,TsC_Cecha8_Format AS Tsd_Cecha8_Format,TsC_Cecha8_Kod AS Tsd_Cecha8_Kod,TsC_Cecha8_Wartosc AS Tsd_Cecha8_Wartosc," & vbNewLine
            SQL = SQL & " 		 TsC_Cecha9_DeAId AS Tsd_Cecha9_DeAId,TsC_Cecha9_Format AS Tsd_Cecha9_Format,TsC_Cecha9_Kod AS Tsd_Cecha9_Kod,TsC_Cecha9_Wartosc AS Tsd_Cecha9_Wartosc," & vbNewLine
            SQL = SQL & " 		 TsC_Cecha10_DeAId AS Tsd_Cecha10_DeAId,TsC_Cecha10_Format AS Tsd_Cecha10_Format,TsC_Cecha10_Kod AS Tsd_Cecha10_Kod,TsC_Cecha10_Wartosc AS Tsd_Cecha10_Wartosc" & vbNewLine
            ' All joins here are LEFT joins, so a TwrZasoby row with no matching TraSElem, feature
            ' or header row still appears, with NULLs that the ISNULL fallbacks above replace.
            ' UNION ALL keeps duplicate rows, so every quantity reaches the SUM in the outer
            ' query.
            SQL = SQL & "  FROM CDN.TwrZasoby LEFT JOIN CDN.TraSElem TraSElem ON Twz_TrSIdDost = TrS_TrSId LEFT JOIN CDN.TraSElemCechy TraSElemCechy ON TrS_TrSId = TsC_TrSId LEFT JOIN CDN.TraElem TraElemDos ON TrS_TrEId = TraElemDos.TrE_TrEId LEFT JOIN CDN.TraNag  ON TrN_TrNId = TraElemDos.TrE_TrNId WHERE Twz_TwrId = @TwrId and Twz_MagId = @MagId UNION ALL" & vbNewLine
            ' The second source takes TraSElem rows (alias A) that refer to another element
            ' through TrS_TrSIdDost. Header data comes via B, the referenced element. When no
            ' header is found, the date falls back to A.TrS_DataOpe.
            SQL = SQL & "    SELECT A.TrS_TrSIdDost AS Tsd_TrsIdDost, ISNULL(TrN_NumerPelny,'Dokument usunięty') AS Tsd_NumerPelny,ISNULL(TrN_NumerObcy,'') AS Tsd_NumerObcy,ISNULL(TrN_DataOpe,A.TrS_DataOpe) AS Tsd_DataOpe,ISNULL(TrN_PodNazwa1,'') AS Tsd_Dostawca,A.TrS_Ilosc AS Tsd_IloscDostepna,ROUND(A.TrS_Wartosc/A.TrS_Ilosc,4) AS  Tsd_Wartosc," & vbNewLine
            SQL = SQL & "          TsC_Cecha1_DeAId AS Tsd_Cecha1_DeAId ,TsC_Cecha1_Format AS Tsd_Cecha1_Format,TsC_Cecha1_Kod AS Tsd_Cecha1_Kod,TsC_Cecha1_Wartosc AS Tsd_Cecha1_Wartosc," & vbNewLine
            SQL = SQL & "          TsC_Cecha2_DeAId AS Tsd_Cecha2_DeAId,TsC_Cecha2_Format AS Tsd_Cecha2_Format,TsC_Cecha2_Kod AS Tsd_Cecha2_Kod,TsC_Cecha2_Wartosc AS Tsd_Cecha2_Wartosc," & vbNewLine
            SQL = SQL & "          TsC_Cecha3_DeAId AS Tsd_Cecha3_DeAId,TsC_Cecha3_Format AS Tsd_Cecha3_Format,TsC_Cecha3_Kod AS Tsd_Cecha3_Kod,TsC_Cecha3_Wartosc AS Tsd_Cecha3_Wartosc," & vbNewLine
            SQL = SQL & "          TsC_Cecha4_DeAId AS Tsd_Cecha4_DeAId,TsC_Cecha4_Format AS Tsd_Cecha4_Format,TsC_Cecha4_Kod AS Tsd_Cecha4_Kod,TsC_Cecha4_Wartosc AS Tsd_Cecha4_Wartosc," & vbNewLine
            SQL = SQL & "          TsC_Cecha5_DeAId AS Tsd_Cecha5_DeAId,TsC_Cecha5_Format AS Tsd_Cecha5_Format,TsC_Cecha5_Kod AS Tsd_Cecha5_Kod,TsC_Cecha5_Wartosc AS Tsd_Cecha5_Wartosc," & vbNewLine
            SQL = SQL & "          TsC_Cecha6_DeAId AS Tsd_Cecha6_DeAId,TsC_Cecha6_Format AS Tsd_Cecha6_Format,TsC_Cecha6_Kod AS Tsd_Cecha6_Kod,TsC_Cecha6_Wartosc AS Tsd_Cecha6_Wartosc," & vbNewLine
            SQL = SQL & "          TsC_Cecha7_DeAId AS Tsd_Cecha7_DeAId,TsC_Cecha7_Format AS Tsd_Cecha7_Format,TsC_Cecha7_Kod AS Tsd_Cecha7_Kod,TsC_Cecha7_Wartosc AS Tsd_Cecha7_Wartosc," & vbNewLine
            SQL = SQL & "          TsC_Cecha8_DeAId AS Tsd_Cecha8_DeAId,TsC_Cecha8_Format AS Tsd_Cecha8_Format,TsC_Cecha8_Kod AS Tsd_Cecha8_Kod,TsC_Cecha8_Wartosc AS Tsd_Cecha8_Wartosc," & vbNewLine
            SQL = SQL & "          TsC_Cecha9_DeAId AS Tsd_Cecha9_DeAId,TsC_Cecha9_Format AS Tsd_Cecha9_Format,TsC_Cecha9_Kod AS Tsd_Cecha9_Kod,TsC_Cecha9_Wartosc AS Tsd_Cecha9_Wartosc," & vbNewLine
            SQL = SQL & "          TsC_Cecha10_DeAId AS Tsd_Cecha10_DeAId,TsC_Cecha10_Format AS Tsd_Cecha10_Format,TsC_Cecha10_Kod AS Tsd_Cecha10_Kod,TsC_Cecha10_Wartosc AS Tsd_Cecha10_Wartosc" & vbNewLine
            ' Features are joined on A.TrS_TrSIdDost, so they come from the referenced element
            ' rather than from A itself. The TrasElemDost join key shifts by one when A.TrS_Rodzaj
            ' is 312000 or 312008. For example, TsD_TrSId 101 then pairs with an A row whose
            ' TrS_TrSId is 100, while other A rows need an exact match.
            SQL = SQL & "   FROM CDN.TraSElem A LEFT JOIN CDN.TraSElemCechy TraSElemCechy ON A.TrS_TrSIdDost = TsC_TrSId LEFT JOIN CDN.TraSElem B ON A.TrS_TrSIdDost = B.TrS_TrSId LEFT JOIN CDN.TraElem  ON B.TrS_TrEId = TrE_TrEId LEFT JOIN CDN.TraNag  ON TrN_TrNId = TrE_TrNId LEFT JOIN CDN.TrasElemDost ON A.TrS_TrSId = case  when A.TrS_Rodzaj in (312000,312008) then (TsD_TrSId-1) else TsD_TrSId end" & vbNewLine
            ' TsD_TsDId IS NULL keeps only A rows that found no TrasElemDost match through the
            ' LEFT JOIN. Requiring TrS_TrSIdDost to be non-null means this source never adds a
            ' NULL group key to the GROUP BY.
            SQL = SQL & "   WHERE A.TrS_TrEId = @CzyBuforBezDostaw AND TsD_TsDId IS NULL AND A.TrS_TrSIdDost IS NOT NULL AND A.Trs_MagId = @MagId AND A.TrS_TwrId = @TwrId ) as z group by Tsd_TrsIdDost   )" & vbNewLine

            ' CREATE FUNCTION must be the only statement in its batch, and each block here sends
            ' exactly one statement.
            Tabela_WykonajPolecenie(SQL, False, 0)


        End If

        ' The same existence check as above, here for the table.
        Tabela = Tabela_Select("*", "sys.objects", "object_id = OBJECT_ID(N'[dbo].[JK_OPT_Produkcja_RO]')  ", "", False, 0)

        If Tabela.Rows.Count = 0 Then

            SQL = ""
            ' The table has an identity key starting at 1 and stepping by 1, with a clustered
            ' primary key on it. Every other column is NOT NULL, and only IleGenerowan has a
            ' default (0). Any insert must therefore supply TrnID, TwrID, TreID, RW_TwrID and
            ' PW_TwrID.
            SQL = SQL & " CREATE TABLE [dbo].[JK_OPT_Produkcja_RO](" & vbNewLine
            SQL = SQL & " 	[JK_OPT_Produkcja_RO_ID] [int] IDENTITY(1,1) NOT NULL," & vbNewLine
            SQL = SQL & " 	[JK_OPT_Produkcja_RO_TrnID] [int] NOT NULL," & vbNewLine
            SQL = SQL & "	    [JK_OPT_Produkcja_RO_TwrID] [int] NOT NULL," & vbNewLine
            SQL = SQL & "	    [JK_OPT_Produkcja_RO_TreID] [int] NOT NULL," & vbNewLine
            SQL = SQL & " 	[JK_OPT_Produkcja_RO_IleGenerowan] [int] NOT NULL CONSTRAINT [DF_JK_OPT_Produkcja_RO_JK_OPT_Produkcja_RO_IleGenerowan]  DEFAULT ((0))," & vbNewLine
            SQL = SQL & "     [JK_OPT_Produkcja_RW_TwrID] [int] NOT NULL," & vbNewLine
            SQL = SQL & "      [JK_OPT_Produkcja_PW_TwrID] [int] NOT NULL," & vbNewLine
            SQL = SQL & "  CONSTRAINT [PK_JK_OPT_Produkcja_RO] PRIMARY KEY CLUSTERED " & vbNewLine
            SQL = SQL & " (" & vbNewLine
            SQL = SQL & " 	[JK_OPT_Produkcja_RO_ID] ASC" & vbNewLine
            SQL = SQL & " )WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]" & vbNewLine
            SQL = SQL & " ) ON [PRIMARY]" & vbNewLine

            Tabela_WykonajPolecenie(SQL, False, 0)

        End If

        Tabela = Tabela_Select("*", "sys.objects", "object_id = OBJECT_ID(N'[dbo].[JK_ATR_Data_to_String]')  ", "", False, 0)

        If Tabela.Rows.Count = 0 Then

            SQL = ""
            ' This scalar function returns the attribute value as text. For @ATR_Format 4, the
            ' value is read as a day count added to 1800-12-28 and returned as yyyy-mm-dd, which
            ' is style 120 cut to 10 characters. For example, format 4 with value '3' gives
            ' '1800-12-31'. Every other format returns the value unchanged. A format-4 value that
            ' is not an integer makes the CAST fail, which fails the calling query.
            SQL = SQL & " create function [dbo].[JK_ATR_Data_to_String] (@ATR_Format int, @ATR_Wartosc nvarchar(max))" & vbNewLine
            SQL = SQL & " Returns nvarchar(max) with encryption " & vbNewLine
            SQL = SQL & " As" & vbNewLine
            SQL = SQL & " Begin" & vbNewLine
            SQL = SQL & " return CASE WHEN @ATR_Format = 4    THEN CONVERT(nvarchar(10), DATEADD(day, cast(@ATR_Wartosc as int), CONVERT(DATETIME, '1800-12-28', 120)),120 )  ELSE @ATR_Wartosc END" & vbNewLine
            SQL = SQL & " End" & vbNewLine

            Tabela_WykonajPolecenie(SQL, False, 0)

        End If

        ' This must run after both objects above exist, because the function created here refers
        ' to them.
        Tabela = Tabela_Select("*", "sys.objects", "object_id = OBJECT_ID(N'[dbo].[JK_Dostepne_Dostawy2]')  ", "", False, 0)

        If Tabela.Rows.Count = 0 Then

            SQL = ""
            ' This function wraps JK_Dostepne_Dostawy with the same three parameters passed
            ' straight through. Each feature value is run through JK_ATR_Data_to_String using its
            ' own format column and replaces the raw value column. DeAId, Format and Kod pass
            ' through unchanged. The column order differs from the inner function, so callers that
            ' read by position must follow this list.
            SQL = SQL & " create  FUNCTION [dbo].[JK_Dostepne_Dostawy2](@TwrId INT, @MagId INT,   @CzyBuforBezDostaw INT )" & vbNewLine
            SQL = SQL & " RETURNS TABLE with encryption" & vbNewLine
            SQL = SQL & " AS" & vbNewLine
            SQL = SQL & " Return" & vbNewLine
            SQL = SQL & " SELECT Tsd_TrsIdDost, Tsd_NumerPelny, Tsd_NumerObcy, Tsd_DataOpe, Tsd_Dostawca, Tsd_IloscDostepna, Tsd_Wartosc, " & vbNewLine
            SQL = SQL & " dbo.JK_ATR_Data_to_String(tsd_cecha1_format,Tsd_Cecha1_Wartosc) AS Tsd_Cecha1_Wartosc," & vbNewLine
            SQL = SQL & " dbo.JK_ATR_Data_to_String(tsd_cecha2_format,Tsd_Cecha2_Wartosc) AS Tsd_Cecha2_Wartosc," & vbNewLine
            SQL = SQL & " dbo.JK_ATR_Data_to_String(tsd_cecha3_format,Tsd_Cecha3_Wartosc) AS Tsd_Cecha3_Wartosc," & vbNewLine
            SQL = SQL & " dbo.JK_ATR_Data_to_String(tsd_cecha4_format,Tsd_Cecha4_Wartosc) AS Tsd_Cecha4_Wartosc," & vbNewLine
            SQL = SQL & " dbo.JK_ATR_Data_to_String(tsd_cecha5_format,Tsd_Cecha5_Wartosc) AS Tsd_Cecha5_Wartosc," & vbNewLine
            SQL = SQL & " dbo.JK_ATR_Data_to_String(tsd_cecha6_format,Tsd_Cecha6_Wartosc) AS Tsd_Cecha6_Wartosc," & vbNewLine
            SQL = SQL & " dbo.JK_ATR_Data_to_String(tsd_cecha7_format,Tsd_Cecha7_Wartosc) AS Tsd_Cecha7_Wartosc," & vbNewLine
            SQL = SQL & " dbo.JK_ATR_Data_to_String(tsd_cecha8_format,Tsd_Cecha8_Wartosc) AS Tsd_Cecha8_Wartosc," & vbNewLine
            SQL = SQL & " dbo.JK_ATR_Data_to_String(tsd_cecha9_format,Tsd_Cecha9_Wartosc) AS Tsd_Cecha9_Wartosc," & vbNewLine
            SQL = SQL & " dbo.JK_ATR_Data_to_String(tsd_cecha10_format,Tsd_Cecha10_Wartosc) AS Tsd_Cecha10_Wartosc," & vbNewLine
            SQL = SQL & " Tsd_Cecha1_DeAId, Tsd_Cecha1_Format, Tsd_Cecha1_Kod,					  " & vbNewLine
            SQL = SQL & " Tsd_Cecha2_DeAId, Tsd_Cecha2_Format, Tsd_Cecha2_Kod,   " & vbNewLine
            SQL = SQL & " Tsd_Cecha3_DeAId, Tsd_Cecha3_Format, Tsd_Cecha3_Kod,  " & vbNewLine
            SQL = SQL & " Tsd_Cecha4_DeAId, Tsd_Cecha4_Format, Tsd_Cecha4_Kod,  " & vbNewLine
            SQL = SQL & " Tsd_Cecha5_DeAId, Tsd_Cecha5_Format, Tsd_Cecha5_Kod,   " & vbNewLine
            SQL = SQL & " Tsd_Cecha6_DeAId, Tsd_Cecha6_Format, Tsd_Cecha6_Kod, " & vbNewLine
            SQL = SQL & " Tsd_Cecha7_DeAId, Tsd_Cecha7_Format, Tsd_Cecha7_Kod,   " & vbNewLine
            SQL = SQL & " Tsd_Cecha8_DeAId, Tsd_Cecha8_Format, Tsd_Cecha8_Kod,   " & vbNewLine
            SQL = SQL & " Tsd_Cecha9_DeAId, Tsd_Cecha9_Format, Tsd_Cecha9_Kod,   " & vbNewLine
            SQL = SQL & " Tsd_Cecha10_DeAId, Tsd_Cecha10_Format, Tsd_Cecha10_Kod " & vbNewLine
            SQL = SQL & " FROM dbo.JK_Dostepne_Dostawy(@TwrId, @MagId, @CzyBuforBezDostaw) AS JK_Dostepne_Dostawy_1" & vbNewLine
            Tabela_WykonajPolecenie(SQL, False, 0)

        End If


    End Sub

    ''' <summary>
    ''' CheckedChanged fires for both the button being checked and the one being unchecked. Only the
    ''' newly checked button acts, so one switch produces one prompt. On confirmation, the
    ''' multiplier fields are set to 1 and 0 and the selection list is replaced by a new empty one.
    ''' Then Wczytaj_Dane runs, DGV_UZ selection is cleared, and Wczytaj_Dane_Surowce runs, in that
    ''' order.
    ''' </summary>
    Private Sub RadioButton_normalne_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_normalne.CheckedChanged
        ' _load makes the handler do nothing while code, such as the revert below, changes the
        ' buttons.
        If _load Then Exit Sub
        If RadioButton_normalne.Checked = True Then
            If JK_Komunikat(_Tlo.MEDIUM, _Ikona.PYTANIE, "", "||Przełączenie listy spowoduje skasowanie zmian w recepturach!||Wszystkie receptury zostaną przywrócone do wartości domyślnych!", "Przełącz", _Button_Ikona.OK, "Nie przełączaj", _Button_Ikona.OK, True, -1, Windows.Forms.DialogResult.OK, -1, "", _Button_Ikona.OK) = Windows.Forms.DialogResult.OK Then

                NumericUpDown_Wielokrotnosc.Value = 1
                NumericUpDown_Wielokrotnosc_DOD.Value = 0

                Lista_Zaznaczonych = New ArrayList

                Wczytaj_Dane()
                DGV_UZ.ClearSelection()
                Wczytaj_Dane_Surowce()

            Else
                ' Declining re-checks the other button. _load is raised around that change so
                ' neither handler prompts or reloads, and the current data and recipe edits stay
                ' as they were.
                _load = True
                RadioButton_stare.Checked = True
                _load = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' This mirrors the handler above with the two buttons swapped, so any change to the reset
    ''' steps has to be made in both.
    ''' </summary>
    Private Sub RadioButton_stare_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_stare.CheckedChanged
        If _load Then Exit Sub
        If RadioButton_stare.Checked = True Then
            If JK_Komunikat(_Tlo.MEDIUM, _Ikona.PYTANIE, "", "||Przełączenie listy spowoduje skasowanie zmian w recepturach!||Wszystkie receptury zostaną przywrócone do wartości domyślnych!", "Przełącz", _Button_Ikona.OK, "Nie przełączaj", _Button_Ikona.OK, True, -1, Windows.Forms.DialogResult.OK, -1, "", _Button_Ikona.OK) = Windows.Forms.DialogResult.OK Then

                NumericUpDown_Wielokrotnosc.Value = 1
                NumericUpDown_Wielokrotnosc_DOD.Value = 0

                Lista_Zaznaczonych = New ArrayList

                Wczytaj_Dane()
                DGV_UZ.ClearSelection()
                Wczytaj_Dane_Surowce()

            Else
                ' As in the other handler, _load keeps this revert from re-entering the prompt and
                ' reload path.
                _load = True
                RadioButton_normalne.Checked = True
                _load = False
            End If


        End If
    End Sub

    ''' <summary>
    ''' This runs after every data binding of DGV_Dostawy and walks all rows, so its cost grows with
    ''' the row count on each rebind.
    ''' </summary>
    Private Sub DGV_Dostawy_DataBindingComplete(sender As Object, e As DataGridViewBindingCompleteEventArgs) Handles DGV_Dostawy.DataBindingComplete
        For Each Row As DataGridViewRow In DGV_Dostawy.Rows
            ' Bound rows raise no RowsAdded under Mono, so each row takes its setting value here.
            DGV_Dostawy_RowsAdded(sender, New DataGridViewRowsAddedEventArgs(Row.Index, 1))
            ' A value cell that is empty or only whitespace is painted red, with the selection
            ' colour red too, so it stays red even in a highlighted row. Otherwise the cell gets a
            ' white background and the grid's default selection colour.
            If Row.Cells("DGV_Dostawy_Wartosc").Value.ToString.Trim = "" Then
                Row.Cells("DGV_Dostawy_Wartosc").Style.BackColor = Color.Red
                Row.Cells("DGV_Dostawy_Wartosc").Style.SelectionBackColor = Color.Red
            Else
                Row.Cells("DGV_Dostawy_Wartosc").Style.BackColor = Color.White
                Row.Cells("DGV_Dostawy_Wartosc").Style.SelectionBackColor = Me.DGV_Dostawy.RowsDefaultCellStyle.SelectionBackColor
            End If
        Next
    End Sub

End Class
