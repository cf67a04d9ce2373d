Imports Xunit
Imports P = Norvetix.DataProcClass

''' <summary>
''' The data steps of the ribbon, one test per family. Each dataset starts from an R object the
''' test makes (the "from R console" source), gets its steps as Functions.AddProcToDataset
''' creates them (New step(dataset), appended to Objects) with the members their panels set, and
''' its R code (DataSet2.RCode) runs in R. The wrapper writes one report line per step that
''' succeeded, so each step's rows, columns and names are read from its own line; values come
''' from the preview file or from R printing them after the script.
''' </summary>
Public Class DataStepTests

    ''' <summary>A dataset whose source step takes the R expression code, as win_FromConsole makes it.</summary>
    Private Shared Function Src(name As String, code As String) As P.DataSet2
        Dim ds As New P.DataSet2(name)
        ds.Objects.Add(New P.from_console(ds) With {.dataset = code})
        Return ds
    End Function

    ''' <summary>Appends steps to the dataset, as AddProcToDataset does.</summary>
    Private Shared Sub Add(ds As P.DataSet2, ParamArray steps() As Object)
        ds.Objects.AddRange(steps)
    End Sub

    Private Shared Function L(ParamArray names() As String) As List(Of String)
        Return names.ToList()
    End Function

    ''' <summary>Ticked columns, as the column-list panels fill them.</summary>
    Private Shared Function C(ParamArray names() As String) As List(Of P.CheckedColumn)
        Return names.Select(Function(n) New P.CheckedColumn(n, "") With {.Checked = True}).ToList()
    End Function

    ''' <summary>
    ''' The report lines of the last run, one per step that succeeded (source first), each as
    ''' "columns rows names" (fields 5, 6 and 7 of "Norvetix:DT:OK:name:size:ncol:nrow:cols:classes").
    ''' </summary>
    Private Shared Function Steps(ds As P.DataSet2) As String()
        Return R.ReportLines(ds).Select(Function(f) String.Join(" ", f.Skip(5).Take(3))).ToArray()
    End Function

    ''' <summary>The preview file of the last run: each column's values joined by "|".</summary>
    Private Shared Function Prw(ds As P.DataSet2) As Dictionary(Of String, String)
        Dim rows = R.Preview(ds).Select(Function(l) l.Split(ControlChars.Tab)).ToArray()
        Return Enumerable.Range(0, rows(0).Length).ToDictionary(Function(i) rows(0)(i),
            Function(i) String.Join("|", rows.Skip(1).Select(Function(r) r(i))))
    End Function

    ''' <summary>Checks "column=values" pairs against the preview (values joined by "|").</summary>
    Private Shared Sub Expect(prw As Dictionary(Of String, String), ParamArray pairs() As String)
        For Each e As String In pairs
            Dim k As String = e.Substring(0, e.IndexOf("="c))
            Assert.Equal(e, k & "=" & prw(k))
        Next
    End Sub

    Private Const Six As String = "data.frame(g=c(""a"",""a"",""b"",""b"",""c"",""c""), x=c(1,2,3,4,5,6), y=c(6,5,4,3,2,1), stringsAsFactors=FALSE)"

    ' dplyr verbs: rows (filter, arrange, slice, head and tail with an empty n, top_n, distinct),
    ' columns and groups (mutate, rename, select, group_by, transmute, ungroup, summarize_at),
    ' sampling and summarize; arrange numbers ticked columns from 0, as its panel does.
    <Fact>
    Public Sub DplyrVerbs()
        Dim a As P.DataSet2 = Src("dv_rows", Six)
        Add(a, New P.data_filter(a) With {.conds = "x > 1"},
            New P.data_arrange(a) With {.cols = New List(Of P.CheckedColumn) From {
                New P.CheckedColumn("x", "") With {.Checked = True, .ArrangeID = 0, .Desc = True}}},
            New P.data_slice(a) With {.slice = "2:5"},
            New P.data_head(a) With {.n = ""}, New P.data_tail(a) With {.n = ""},
            New P.data_top_n(a) With {.n = "3", .wt = "x"},
            New P.data_distinct(a) With {.cols = C("g")})
        Dim b As P.DataSet2 = Src("dv_cols", Six)
        Add(b, New P.data_mutate(b) With {.script = "z = x * 2"},
            New P.data_rename(b) With {.cols = New List(Of P.CheckedColumn) From {New P.CheckedColumn("z", "") With {.Fun = "zz"}}},
            New P.data_select(b) With {.cols = C("g", "zz")},
            New P.data_group_by(b) With {.cols = C("g")},
            New P.data_transmute(b) With {.script = "m = max(zz)"},
            New P.data_ungroup(b),
            New P.data_summarize_at(b) With {.cols = C("m"), .funs = "sum"})
        Dim s As P.DataSet2 = Src("dv_samp", Six)
        Add(s, New P.data_sample_n(s) With {.size = "4"}, New P.data_sample_frac(s) With {.size = "0.5"},
            New P.data_summarize(s) With {.ColumnName = "n", .AggregateFunction = "length", .Column = "x"})
        Dim o As P.DataSet2 = Src("dv_arr", Six)
        Add(o, New P.data_arrange(o) With {.cols = New List(Of P.CheckedColumn) From {New P.CheckedColumn("g", "") With {.Checked = True, .ArrangeID = 0},
                New P.CheckedColumn("x", "") With {.Checked = True, .ArrangeID = 1, .Desc = True}}})
        R.RunOk(a.RCode(True) & b.RCode(True) & s.RCode(True) & o.RCode(True))

        ' x 2..6, then 6..2, then 5..2; head and tail keep all 4; the top 3 by x are 5,4,3 (c,b,b).
        Assert.Equal({"3 6 g|x|y", "3 5 g|x|y", "3 5 g|x|y", "3 4 g|x|y", "3 4 g|x|y", "3 4 g|x|y", "3 3 g|x|y", "1 2 g"}, Steps(a))
        Assert.Equal("c|b", Prw(a)("g"))
        ' Grouped max of z = 2x per g is 4,4,8,8,12,12; after ungroup one sum over all rows.
        Assert.Equal({"3 6 g|x|y", "4 6 g|x|y|z", "4 6 g|x|y|zz", "2 6 g|zz", "2 6 g|zz", "2 6 g|m", "2 6 g|m", "1 1 m"}, Steps(b))
        Assert.Equal("48", Prw(b)("m"))
        Assert.Equal({"3 6 g|x|y", "3 4 g|x|y", "3 2 g|x|y", "1 1 n"}, Steps(s))
        Assert.Equal("2", Prw(s)("n"))
        ' Editing summarize's custom expression marks its dataset for a rerun.
        s.Updated = False
        s.Objects(3).CustomSum = "n=n()"
        Assert.True(s.Updated)
        ' By g, then by x descending within each g.
        Assert.Equal("2|1|4|3|6|5", Prw(o)("x"))
    End Sub

    ' Joins on two id pairs, bind_cols and bind_rows; intersect, union, union_all and setdiff both
    ' ways, each on the dataset named in y; setdiff "yx" with no y passes the dataset as x.
    <Fact>
    Public Sub JoinsAndSetOperations()
        Dim y As P.DataSet2 = Src("js_y", "data.frame(id2=c(1,2,3), k2=c(""a"",""b"",""b""), w=c(100,200,300))")
        Dim z As P.DataSet2 = Src("js_z", "data.frame(z=c(""p"",""q""))")
        Dim j As P.DataSet2 = Src("js_j", "data.frame(id=c(1,2,3,4), k=c(""a"",""a"",""b"",""b""), v=c(10,20,30,40))")
        Add(j, New P.data_join(j) With {.Join_Type = "inner_join", .y = "js_y", .xid = "id,k", .yid = "id2,k2"},
            New P.data_bind_cols(j) With {.y = "js_z"}, New P.data_bind_rows(j) With {.y = "js_y"})
        Dim sy As P.DataSet2 = Src("js_sy", "data.frame(a=c(3,4,5))")
        Dim ops As New Dictionary(Of String, Func(Of P.DataSet2, Object)) From {
            {"js_int", Function(d) New P.data_intersect(d) With {.y = "js_sy"}},
            {"js_uni", Function(d) New P.data_union(d) With {.y = "js_sy"}},
            {"js_all", Function(d) New P.data_union_all(d) With {.y = "js_sy"}},
            {"js_sxy", Function(d) New P.data_setdiff(d) With {.y = "js_sy", .Mode = "xy"}},
            {"js_syx", Function(d) New P.data_setdiff(d) With {.y = "js_sy", .Mode = "yx"}}}
        Dim code As String = y.RCode(True) & z.RCode(True) & j.RCode(True) & sy.RCode(True)
        Dim sets As New List(Of P.DataSet2)
        For Each op In ops
            Dim d As P.DataSet2 = Src(op.Key, "data.frame(a=c(1,2,3,4,6))")
            Add(d, op.Value(d))
            sets.Add(d)
            code &= d.RCode(True)
        Next
        R.RunOk(code)

        ' (1,a) and (3,b) match on both ids; z is bound beside them, js_y's 3 rows below.
        Assert.Equal({"3 4 id|k|v", "4 2 id|k|v|w", "5 2 id|k|v|w|z", "7 5 id|k|v|w|z|id2|k2"}, Steps(j))
        Assert.Equal("1|3|NA|NA|NA", Prw(j)("id"))
        ' {1,2,3,4,6} against {3,4,5}: 3,4 | 1..6 | 8 rows | 1,2,6 | 5.
        Assert.Equal({"2", "6", "8", "3", "1"}, sets.Select(Function(d) R.Report(d)(6)).ToArray())
        Assert.Equal("5", Prw(sets(4))("a"))
        ' Switching setdiff's order marks its dataset for a rerun, as a run marks it done.
        sets(3).Updated = False
        sets(3).Objects(1).Mode = "yx"
        Assert.True(sets(3).Updated)

        ' With no y, "yx" writes the same call as "xy": R misses y, not the dataset.
        Dim e As P.DataSet2 = Src("js_e", "data.frame(a=1)")
        Add(e, New P.data_setdiff(e) With {.Mode = "yx"})
        Dim res As RResult = R.Run(e.RCode(True))
        Assert.Contains("argument ""y"" is missing", res.Errors)
    End Sub

    ' tidyr reshaping, chained: separate_rows, gather, spread, unite, separate, complete, transpose.
    <Fact>
    Public Sub TidyrReshaping()
        Dim d As P.DataSet2 = Src("tr_d", "data.frame(id=c(1,2), tags=c(""x,y"",""z""), a=c(1,2), b=c(3,4), stringsAsFactors=FALSE)")
        Add(d, New P.data_separate_rows(d) With {.cols = L("tags"), .sep = ""","""},
            New P.data_gather(d) With {.expression = L("a", "b")},
            New P.data_spread(d) With {.key = "key", .value = "value"},
            New P.data_unite(d) With {.col = """ab""", .cols = L("a", "b")},
            New P.data_separate(d) With {.col = "ab", .into = "c(""p"",""q"")", .sep = """_""", .convert = True},
            New P.data_complete(d) With {.cols = C("id", "tags"), .fill = "list(p=0L)"},
            New P.data_transpose(d))
        R.RunOk(d.RCode(True))

        Assert.Equal({"4 2 id|tags|a|b", "4 3 id|tags|a|b", "4 6 id|tags|key|value", "4 3 id|tags|a|b",
                      "3 3 id|tags|ab", "4 3 id|tags|p|q", "4 6 id|tags|p|q", "7 4 rowname|V1|V2|V3|V4|V5|V6"}, Steps(d))
        ' The columns of the completed table, now rows: id 1 has x,y; id 2 has z; p filled with 0.
        ' (as.matrix pads the numbers to the width of NA, hence no spaces compared)
        Expect(Prw(d).ToDictionary(Function(kv) kv.Key, Function(kv) kv.Value.Replace(" ", "")),
               "rowname=id|tags|p|q", "V1=1|x|1|3", "V3=1|z|0|NA")
    End Sub

    ' NA handling: fill down, replace_na in one column, drop_na on one column.
    <Fact>
    Public Sub NaHandling()
        Dim d As P.DataSet2 = Src("na_d", "data.frame(g=c(""a"",NA,""b"",NA), x=c(1,NA,3,4), y=c(NA,2,NA,4), stringsAsFactors=FALSE)")
        Add(d, New P.data_fill_na(d) With {.cols = L("g")},
            New P.data_replace_na(d) With {.col = "y", .replace = "0"},
            New P.data_drop_na(d) With {.cols = L("x")})
        R.RunOk(d.RCode(True))

        Assert.Equal({"3 4 g|x|y", "3 4 g|x|y", "3 4 g|x|y", "3 3 g|x|y"}, Steps(d))
        Expect(Prw(d), "g=a|b|b", "x=1|3|4", "y=0|0|4")
    End Sub

    ' Factors: each step writes a new column, whose levels R prints after the script.
    <Fact>
    Public Sub Factors()
        Dim d As P.DataSet2 = Src("fc_d", "data.frame(g=c(""a"",""b"",""b"",""c"",""c"",""c""), x=c(6,5,4,3,2,1), y=1:6, stringsAsFactors=FALSE)")
        Add(d, New P.factor(d) With {.col = "g", .colNAme = "f", .levels = "c(""c"",""b"",""a"",""z"")"},
            New P.factor_drop(d) With {.col = "f", .colNAme = "fd"},
            New P.factor_expand(d) With {.col = "fd", .colNAme = "fe", .add = """y"""},
            New P.factor_anon(d) With {.col = "g", .colNAme = "fa", .prefix = """L"""},
            New P.factor_collapse(d) With {.col = "g", .colNAme = "fc", .code = "AB = c(""a"",""b"")"},
            New P.factor_inorder(d) With {.col = "fa", .colNAme = "fo"},
            New P.factor_infreq(d) With {.col = "g", .colNAme = "fi"},
            New P.factor_lump(d) With {.col = "g", .colNAme = "fl", .n = "1"},
            New P.factor_other(d) With {.col = "g", .colNAme = "fot", .keep = "c(""a"")"},
            New P.factor_recode(d) With {.col = "g", .colNAme = "fr", .code = "A = ""a"""},
            New P.factor_relevel(d) With {.col = "g", .colNAme = "frl", .code = """b"""},
            New P.factor_reorder(d) With {.col = "g", .colNAme = "fro", .x = "x"},
            New P.factor_reorder2(d) With {.col = "g", .colNAme = "fr2", .x = "x", .y = "y"},
            New P.factor_rev(d) With {.col = "g", .colNAme = "frv"},
            New P.factor_shift(d) With {.col = "fd", .colNAme = "fs"},
            New P.factor_shuffle(d) With {.col = "g", .colNAme = "fsh"})
        ' explicit_na in a dataset of its own, so that its failure would not hide the others.
        Dim x As P.DataSet2 = Src("fc_x", "data.frame(h=c(""p"",NA))")
        Add(x, New P.factor_explicit_na(x) With {.col = "h", .colNAme = "fx", .na_level = """none"""})
        Dim lv As String = R.RunOk(d.RCode(True) & x.RCode(True) &
            "for (n in names(fc_d)) if (is.factor(fc_d[[n]])) cat(n, paste(levels(fc_d[[n]]), collapse=""|""), ""\n"")" & vbLf &
            "cat(""fo:"", identical(levels(fc_d$fo), unique(as.character(fc_d$fa))), ""fsh:"", sort(levels(fc_d$fsh)), ""\n"")" & vbLf &
            "if (exists(""fc_x"")) cat(""fx"", levels(fc_x$fx), ""\n"")").Output.Replace(vbCr, "")

        ' z is unused (dropped), y added; anon gives L1..L3; the reorders go by median x and by y at the largest x.
        For Each e In {"f c|b|a|z", "fd c|b|a", "fe c|b|a|y", "fa L1|L2|L3", "fc AB|c", "fi c|b|a", "fl c|Other",
                       "fot a|Other", "fr A|b|c", "frl b|a|c", "fro c|b|a", "fr2 c|b|a", "frv c|b|a", "fs b|a|c",
                       "fo: TRUE fsh: a b c"}
            Assert.Contains(e & " " & vbLf, lv)
        Next
        Assert.Contains("fx p none " & vbLf, lv)
    End Sub

    ' Strings: each step writes a new column; the values are read from the preview.
    <Fact>
    Public Sub Strings()
        Dim d As P.DataSet2 = Src("st_d", "data.frame(s=c("" Hello World "",""ab12cd""), n=c(1,22), t=c(""x"",NA), stringsAsFactors=FALSE)")
        Add(d, New P.string_(d) With {.col = "n", .colNAme = "nc"},
            New P.string_c(d) With {.colNAme = "sc", .c = "t, nc", .sep = """-"""},
            New P.string_count(d) With {.col = "s", .colNAme = "cnt", .pattern = """o"""},
            New P.string_detect(d) With {.col = "s", .colNAme = "det", .pattern = """[0-9]"""},
            New P.string_extract(d) With {.col = "s", .colNAme = "ext", .pattern = """[0-9]+"""},
            New P.string_length(d) With {.col = "s", .colNAme = "len"},
            New P.string_locate(d) With {.col = "s", .colNAme = "loc", .pattern = """l"""},
            New P.string_pad(d) With {.col = "nc", .colNAme = "pad", .width = "3", .pad = """0"""},
            New P.string_replace_na(d) With {.col = "t", .colNAme = "rna", .replacement = """none"""},
            New P.string_replace(d) With {.col = "s", .colNAme = "rep", .pattern = """[0-9]+""", .replacement = """#"""},
            New P.string_sub(d) With {.col = "s", .colNAme = "sub", .start = "2", ._end = "6"},
            New P.string_to_lower(d) With {.col = "s", .colNAme = "lo"},
            New P.string_to_title(d) With {.col = "s", .colNAme = "ti"},
            New P.string_to_upper(d) With {.col = "s", .colNAme = "up"},
            New P.string_trim(d) With {.col = "s", .colNAme = "tr"},
            New P.string_trunc(d) With {.col = "s", .colNAme = "tru", .width = "5"},
            New P.string_word(d) With {.col = "tr", .colNAme = "wd", .start = "2"})
        Dim res As RResult = R.RunOk(d.RCode(True) & "cat(""class:"", class(st_d), ""\n"")")

        Expect(Prw(d), "nc=1|22", "sc=x-1|NA", "cnt=2|0", "det=FALSE|TRUE", "ext=NA|12", "len=13|6", "loc=4|NA",
               "pad=001|022", "rna=x|none", "rep= Hello World |ab#cd", "sub=Hello|b12cd", "lo= hello world |ab12cd",
               "ti= Hello World |Ab12cd", "up= HELLO WORLD |AB12CD", "tr=Hello World|ab12cd", "tru= H...|ab...", "wd=World|NA")
        Assert.Equal("character", R.Report(d)(8).Split(","c)(3).Trim())
        ' str_locate's rowwise grouping is undone, so later steps see a plain data frame.
        Assert.Contains("class: tbl_df tbl data.frame " & vbLf, res.Output.Replace(vbCr, ""))
    End Sub

    ' Dates: each step writes a new column, read from the preview; the first steps are date_add
    ' (a period of months) and date_update (lubridate's update methods). date_parse also runs at
    ' its defaults the formats whose functions lack some of its arguments (yq, hms, hm, ms), in a
    ' dataset with a date-time column.
    <Fact>
    Public Sub Dates()
        Const Days As String = "data.frame(s=c(""15/03/2021"",""10/01/2020""), d0=as.Date(c(""2021-03-15"",""2020-01-10"")), stringsAsFactors=FALSE)"
        Dim d As P.DataSet2 = Src("dt_d", Days)
        Add(d, New P.date_add(d) With {.col = "d0", .colNAme = "ad", .month = "1", .day = "2"},
            New P.date_update(d) With {.col = "d0", .colNAme = "up", .year = "2000"},
            New P.date_parse(d) With {.col = "s", .colNAme = "dt", .format = "dmy"},
            New P.date_component(d) With {.col = "dt", .colNAme = "yr", .format = "year"},
            New P.date_make(d) With {.colNAme = "mk", .year = "2020", .month = "2", .day = "29", .hour = "12"},
            New P.date_round(d) With {.col = "dt", .colNAme = "rd", .unit = """month"""},
            New P.date_floor(d) With {.col = "dt", .colNAme = "fl", .unit = """year"""},
            New P.date_ceiling(d) With {.col = "dt", .colNAme = "ce", .unit = """month"""},
            New P.date_rollback(d) With {.col = "dt", .colNAme = "rb"},
            New P.date_set_timezone(d) With {.col = "mk", .colNAme = "tk", .tzone = """Asia/Tokyo"""})
        Dim f As P.DataSet2 = Src("dt_f", "data.frame(q=c(""2021.1"",""2020.4""), t=c(""12:30:15"",""1:02:03""), h=c(""12:30"",""1:02""), " &
            "w=as.POSIXct(c(""2021-01-01 10:00"",""2021-01-02 11:00""), tz=""UTC""), stringsAsFactors=FALSE)")
        Add(f, New P.date_parse(f) With {.col = "q", .colNAme = "yq", .format = "yq"}, New P.date_parse(f) With {.col = "t", .colNAme = "hms", .format = "hms"},
            New P.date_parse(f) With {.col = "h", .colNAme = "hm", .format = "hm"}, New P.date_parse(f) With {.col = "h", .colNAme = "ms", .format = "ms"})
        ' Only two-name classes (a date-time and an ordered factor).
        Dim g As P.DataSet2 = Src("dt_g", "data.frame(w=as.POSIXct(""2021-01-01"", tz=""UTC""), o=factor(""a"", ordered=TRUE))")
        R.RunOk(d.RCode(True) & f.RCode(True) & g.RCode(True))

        Expect(Prw(f), "yq=2021-01-01|2020-10-01", "hms=12H 30M 15S|1H 2M 3S", "hm=12H 30M 0S|1H 2M 0S", "ms=12M 30S|1M 2S")
        Expect(Prw(d), "ad=2021-04-17|2020-02-12", "up=2000-03-15|2000-01-10", "dt=2021-03-15|2020-01-10", "yr=2021|2020",
               "mk=2020-02-29 12:00:00|2020-02-29 12:00:00", "rd=2021-03-01|2020-01-01", "fl=2021-01-01|2020-01-01",
               "ce=2021-04-01|2020-02-01", "rb=2021-02-28|2019-12-31", "tk=2020-02-29 21:00:00|2020-02-29 21:00:00")
        Assert.Equal("Date", R.Report(d)(8).Split(","c)(4).Trim())
        ' The report gives one class per column, the last of its classes.
        Assert.Equal("character, character, character, POSIXt, Date, Period, Period, Period", R.Report(f)(8))
        Assert.Equal("POSIXt, factor", R.Report(g)(8))
    End Sub

    ' Numeric steps, each into a new column; cut in its basic and width modes.
    <Fact>
    Public Sub Numeric()
        Dim d As P.DataSet2 = Src("nm_d", "data.frame(s=c(""1.25"",""-2.75"",""3.5""), x=c(1.25,-2.75,3.5), stringsAsFactors=FALSE)")
        Add(d, New P.numeric(d) With {.col = "s", .colNAme = "n"},
            New P.numeric_ceiling(d) With {.col = "x", .colNAme = "ce"},
            New P.numeric_floor(d) With {.col = "x", .colNAme = "fl"},
            New P.numeric_trunc(d) With {.col = "x", .colNAme = "tr"},
            New P.numeric_round(d) With {.col = "x", .colNAme = "ro", .digits = "1"},
            New P.numeric_math(d) With {.col = "x", .colNAme = "ab", .mode = "abs"},
            New P.numeric_recsale(d) With {.col = "x", .colNAme = "rs"},
            New P.numeric_cut(d) With {.col = "x", .colNAme = "cb", .Mode = """basic""", .breaks = "c(-3,0,4)"},
            New P.numeric_cut(d) With {.col = "x", .colNAme = "cw", .Mode = """width""", .width_width = "4", .width_boundary = "0"})
        R.RunOk(d.RCode(True))

        Expect(Prw(d), "n=1.25|-2.75|3.5", "ce=2|-2|4", "fl=1|-3|3", "tr=1|-2|3", "ro=1.2|-2.8|3.5", "ab=1.25|2.75|3.5",
               "rs=0.64|0|1", "cb=(0,4]|(-3,0]|(0,4]", "cw=(0,4]|[-4,0]|(0,4]")
        Assert.Equal(10, Steps(d).Length)
    End Sub

    ' SQL through sqldf, then custom R code; the wrapper removes its own variables at the end.
    <Fact>
    Public Sub SqlAndCustomR()
        Dim d As P.DataSet2 = Src("sq_d", Six)
        Add(d, New P.data_sql(d) With {.sql = "select g, sum(x) as sx from sq_d group by g"},
            New P.data_r(d) With {.r = "sq_d <- subset(sq_d, sx > 3)"})
        Dim res As RResult = R.RunOk(d.RCode(True) & "cat(""left:"", exists(""stgr_x""), exists(""out_x""), ""\n"")")

        Assert.Equal({"3 6 g|x|y", "2 3 g|sx", "2 2 g|sx"}, Steps(d))
        Assert.Equal("7|11", Prw(d)("sx"))
        Assert.Contains("left: FALSE FALSE", res.Output)
    End Sub
End Class
