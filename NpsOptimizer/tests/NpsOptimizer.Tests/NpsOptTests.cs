/*
 * Tests NpsOpt by writing small input texts to temporary files, reading them, and checking the set
 * members, table cells and validity it reports. Other tests check the exception thrown for each
 * kind of bad statement and for a missing file. They also cover edits made with changeValue,
 * addMember and deleteMember, followed by restructure, which brings the tables in line with
 * changed sets. The last test checks write: its output must read back to the same data and, when
 * written again, to the same text.
 */
using System.Collections.Generic;
using System.IO;
using NpsOptimizer;
using Xunit;

public class NpsOptTests
{
    /// <summary>
    /// Statements end with ';'. A param's braces name its sets in order, and each entry lists one
    /// member per set and then the value. COST has 2 sets, so each entry takes 3 tokens. EFF has 3
    /// sets, so each takes 4 tokens, and EFF gives only 2 of its 8 cells.
    /// </summary>
    private const string Data =
        "# comment to the end of the line\n" +
        "set POLLUTANT := TSS TN ;\n" +
        "set LANDUSE := RES COM ;\n" +
        "set BMP := BIO POR ;\n" +
        "param RMAX_TOT {POLLUTANT} := TSS 100 TN ^ ;\n" +
        "param COST {BMP, LANDUSE} := BIO RES 10  BIO COM *  POR RES 5  POR COM 6 ;\n" +
        "param EFF {BMP, LANDUSE, POLLUTANT} := BIO RES TSS 0.8  BIO RES TN 0.3 ;\n";

    /// <summary>
    /// Writes the text to a new temporary file and returns its path, because NpsOpt reads only from
    /// a path.
    /// </summary>
    private static string File(string text)
    {
        string path = Path.GetTempFileName();
        System.IO.File.WriteAllText(path, text);
        return path;
    }

    /// <summary>
    /// The set keeps one walking position that reset, hasNext and next share. Resetting first lists
    /// every member even if the caller has already moved the position, and the walk leaves the
    /// position at the end.
    /// </summary>
    private static List<string> Members(Set set)
    {
        var members = new List<string>();
        set.reset();
        while (set.hasNext)
        {
            members.Add(set.next());
        }
        return members;
    }

    [Fact]
    public void ASmallFileReadsIntoSetsTablesAndValues()
    {
        var data = new NpsOpt(File(Data));
        // Set and table names keep the order the file declares them in, unlike members, which come
        // back sorted.
        Assert.Equal(new[] { "POLLUTANT", "LANDUSE", "BMP" }, data.namesOfSets);
        Assert.Equal(new[] { "RMAX_TOT" }, data.namesOfTable1Ds);
        Assert.Equal(new[] { "COST" }, data.namesOfTable2Ds);
        Assert.Equal(new[] { "EFF" }, data.namesOfTable3Ds);

        Set landUse = data.getSet("LANDUSE");
        Assert.Equal(2, landUse.numberOfMembers);
        // The position stands on the first member once the file is read; members come sorted.
        Assert.Equal("COM", landUse.next());
        Assert.Equal(new[] { "COM", "RES" }, Members(landUse));

        Assert.Equal("POLLUTANT", data.getTable1D("RMAX_TOT").nameOfSet);
        Assert.Equal("100", data.getTable1D("RMAX_TOT").getValue("TSS"));
        // A cell written as '^' and a cell left out of the file (POR COM TSS below) both read back
        // as the text "^".
        Assert.Equal("^", data.getTable1D("RMAX_TOT").getValue("TN"));
        Table2D cost = data.getTable2D("COST");
        Assert.Equal(new[] { "BMP", "LANDUSE" }, new[] { cost.nameOfSetX, cost.nameOfSetY });
        Assert.Equal("*", cost.getValue("BIO", "COM"));
        Assert.Equal("5", cost.getValue("POR", "RES"));
        Table3D eff = data.getTable3D("EFF");
        Assert.Equal(new[] { "BMP", "LANDUSE", "POLLUTANT" }, new[] { eff.nameOfSetX, eff.nameOfSetY, eff.nameOfSetZ });
        Assert.Equal("0.3", eff.getValue("BIO", "RES", "TN"));
        Assert.Equal("^", eff.getValue("POR", "COM", "TSS"));
        // The test only asserts that this data is not valid.
        Assert.False(data.isValid);
    }

    /// <summary>
    /// Each case breaks one rule. "{A A}" lacks the comma between sets. In the "cut short" case, P
    /// over A and B needs 3 tokens per entry, so "x u 1 x" leaves 1 token over.
    /// </summary>
    [Theory]
    [InlineData("set A := x y ;\nfoo B := z ;", "line 2")]
    [InlineData("set A := x y\nparam P {A} := x 1 ;", "missing ';'")]
    [InlineData("set A x y ;", "missing ':='")]
    [InlineData("set A := x ;\nparam P {B} := x 1 ;", "'B' not declared")]
    [InlineData("set A := x ;\nparam P {A A} := x x 1 ;", "separated by ','")]
    [InlineData("set A := x ;\nparam P {A} := y 1 ;", "not a member")]
    [InlineData("set A := x ;\nset B := u ;\nparam P {A, B} := x u 1 x ;", "cut short")]
    [InlineData("set A := x ;\nparam P {A} := x ten ;", "not a value")]
    public void AStatementThatDoesNotReadNamesItsLine(string text, string message)
    {
        // NpsOpt refuses the file in its constructor, so no half-read object is left behind.
        var error = Assert.Throws<InputFileErrorException>(() => new NpsOpt(File(text)));
        Assert.Contains(message, error.ToString());
        Assert.Contains("line", error.ToString());
        // A caller that catches it as a plain Exception reads the same text.
        Assert.Equal(error.ToString(), ((System.Exception)error).Message);
    }

    [Fact]
    public void AMissingFileIsReported()
    {
        // Written with its full name because System.IO is also imported and has a type of the same
        // name. The message is "File Not Found: " followed by the path exactly as given.
        var error = Assert.Throws<NpsOptimizer.FileNotFoundException>(() => new NpsOpt("/no/such/input.dat"));
        Assert.Equal("File Not Found: /no/such/input.dat", error.ToString());
        Assert.Equal(error.ToString(), ((System.Exception)error).Message);
    }

    [Fact]
    public void ValuesChangeInEachKindOfTable()
    {
        var data = new NpsOpt(File(Data));
        data.changeValue("RMAX_TOT", "TN", "42");
        // 2-D: table, Y, X, value; 3-D: table, Z, Y, X, value (the editor's argument orders).
        data.changeValue("COST", "COM", "BIO", "7.5");
        data.changeValue("EFF", "TN", "COM", "POR", "*");
        Assert.Equal("42", data.getTable1D("RMAX_TOT").getValue("TN"));
        Assert.Equal("7.5", data.getTable2D("COST").getValue("BIO", "COM"));
        Assert.Equal("*", data.getTable3D("EFF").getValue("POR", "COM", "TN"));
    }

    [Fact]
    public void AnAddedMemberReadsEmptyUntilItsValuesAreGiven()
    {
        var data = new NpsOpt(File("set A := x ;\nset B := u ;\nparam P {A} := x 1 ;\nparam Q {A, B} := x u 2 ;\n" +
            "param RMAX_TOT {A} := x 1 ;\nparam POLLUTANT_REDUCTION {A} := x 1 ;\n"));
        Assert.True(data.isValid);
        // Adding the same member twice has no further effect: A holds x and w, so the count is 2.
        data.addMember("A", "w");
        data.addMember("A", "w");
        Assert.Equal(2, data.getSet("A").numberOfMembers);
        Assert.Equal(new[] { "w", "x" }, Members(data.getSet("A")));
        // The new member's cell already reads "^" before restructure runs.
        Assert.Equal("^", data.getTable1D("P").getValue("w"));
        data.restructure();
        // Validity drops once the tables hold the new member's empty cells. Filling P alone is not
        // enough; P and Q must both be given values for w.
        Assert.False(data.isValid);
        data.changeValue("P", "w", "3");
        Assert.False(data.isValid);
        // Here "u" is the Y member and "w" the X member, so this fills cell (w, u) of Q.
        data.changeValue("Q", "u", "w", "*");
        // The two tables the editor does not show may stay empty.
        Assert.Equal("^", data.getTable1D("RMAX_TOT").getValue("w"));
        Assert.True(data.isValid);
    }

    [Fact]
    public void ADeletedMemberLeavesItsSetAndTablesAfterRestructure()
    {
        string path = File("set A := a b c d ;\nparam P {A} := a 1 b 2 c 3 d 4 ;\n");
        var data = new NpsOpt(path);
        // Each deletion shrinks the set at once, but P keeps a's value "1" until restructure
        // removes it, after which the cell reads "^".
        data.deleteMember("A", "b");
        data.deleteMember("A", "a");
        Assert.Equal(2, data.getSet("A").numberOfMembers);
        Assert.Equal(new[] { "c", "d" }, Members(data.getSet("A")));
        Assert.Equal("1", data.getTable1D("P").getValue("a"));
        data.restructure();
        Assert.Equal("^", data.getTable1D("P").getValue("a"));
        data.write(path);
        // The written lines show the output format: each param entry is preceded by two spaces,
        // and only the remaining members c and d appear.
        Assert.Equal(new[] { "set A := c d ;", "param P {A} :=  c 3  d 4 ;" }, System.IO.File.ReadAllLines(path));
    }

    [Fact]
    public void WrittenDataReadsBackUnchanged()
    {
        var data = new NpsOpt(File(Data));
        data.changeValue("COST", "RES", "POR", "11");
        string path = File("");
        // Writes to a separate empty temp file, so the reread depends only on what write produced.
        data.write(path);
        string first = System.IO.File.ReadAllText(path);
        var again = new NpsOpt(path);
        Assert.Equal("11", again.getTable2D("COST").getValue("POR", "RES"));
        Assert.Equal("^", again.getTable1D("RMAX_TOT").getValue("TN"));
        Assert.Equal(new[] { "POLLUTANT", "LANDUSE", "BMP" }, again.namesOfSets);
        again.write(path);
        // Writing the reread data gives text identical to the first write, so one pass through
        // read and write already yields a stable form.
        Assert.Equal(first, System.IO.File.ReadAllText(path));
    }
}
