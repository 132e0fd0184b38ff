using System;
using System.Collections.Generic;
using Sage.Lambda;
using Sage.Lambda.Exceptions;
using Xunit;

namespace Sage.Lambda.Tests
{
    public class ParserTests
    {
        [Theory]
        [InlineData("return 2 + 3 * 4 - 10 / 5;", 12)]
        [InlineData("return (2 + 3) * 4 % 7;", 6)]
        [InlineData("return -3 + 10 << 1;", 14)]
        [InlineData("int a = 5; a += 2; a *= 3; a++; --a; return a;", 21)]
        [InlineData("return 7 > 3 && !(2 == 3) ? 1 : 0;", 1)]
        [InlineData("return 5L > int.MaxValue ? 1 : 2;", 2)]
        [InlineData("return 2e3-1;", 1999)]
        public void Run_Arithmetic(string script, long expected)
        {
            Assert.Equal(expected, Convert.ToInt64(new Parser().Run(script)));
        }

        [Fact]
        public void Run_LoopsLambdaTryAndOutput()
        {
            var parser = new Parser();
            var output = new List<string>();
            parser.OnWrite += (s, e) => output.Add(e.Text);
            var script = @"() => {
                int total = 0;
                for (int i = 1; i <= 10; i++) { if (i % 2 == 0) continue; total += i; }
                int n = 0;
                while (true) { n++; if (n == 3) break; }
                Func<int, int> twice = ((int x) => x * 2);
                var list = new List<int> { 1, 2, 3 };
                int sum = 0;
                foreach (var item in list) { sum += twice(item); }
                string caught = ""none"";
                try { throw new InvalidOperationException(""bad""); }
                catch (InvalidOperationException ex) { caught = ex.Message; }
                finally { this.WriteLine(""done""); }
                this.WriteLine($""{total}/{n}/{sum}/{caught}"");
                return total + n + sum; }";
            Assert.Equal(25 + 3 + 12, parser.RunAs<int>(script));
            Assert.Equal(new[] { "done" + Environment.NewLine, "25/3/12/bad" + Environment.NewLine }, output);
        }

        [Fact]
        public void Run_ParametersAndSwitch()
        {
            var parser = new Parser();
            parser.Parameters.Add("grade", "B");
            Assert.Equal("good", parser.Run(@"switch (grade) { case ""A"": return ""best""; case ""B"": return ""good""; default: return ""other""; }"));
            Assert.Equal(9, parser.Run("(int x, int y) => x * y", 3, 3));
        }

        [Theory]
        [InlineData("int a = 1; int a = 2;")]
        [InlineData("break;")]
        [InlineData("if (1) return 2;")]
        [InlineData("goto nowhere;")]
        public void Parse_RejectsBadScripts(string script)
        {
            Assert.Throws<ParserException>(() => new Parser().Parse(script));
        }

        [Fact]
        public void Run_MissingParameterValue_Throws()
        {
            var parser = new Parser();
            var lambda = parser.ParseAs<Func<int, int>>("(int v) => v + 1");
            parser.Parameters.Add("v", 1);
            Assert.Equal(2, parser.Run(lambda));
            Assert.Throws<ApplicationException>(() => new Parser().Run(lambda));
        }

        [Theory]
        [InlineData("int i = 0; int n = 0; do { i++; n++; if (n < 10) continue; } while (i < 3); return i;", 3)]
        [InlineData("int s = 0; for (int i = 0; i < 4; i++) { switch (i) { case 1: continue; default: break; } s += i; } return s;", 5)]
        public void Run_ContinueGoesToTheLoopsNextPass(string script, int expected)
        {
            Assert.Equal(expected, new Parser().Run(script));
        }

        [Fact]
        public void Run_NumberLiteralsReadTheSameInAnyCulture()
        {
            var culture = System.Threading.Thread.CurrentThread.CurrentCulture;
            System.Threading.Thread.CurrentThread.CurrentCulture = new System.Globalization.CultureInfo("de-DE");
            try
            {
                Assert.Equal(1.5, new Parser().Run("return 1.5;"));
                Assert.Equal(2.25m, new Parser().Run("return 2.25m;"));
            }
            finally
            {
                System.Threading.Thread.CurrentThread.CurrentCulture = culture;
            }
        }

        [Fact]
        public void Run_DecimalPointNumberWithExponent()
        {
            Assert.Equal(0.25, new Parser().Run("return 2.5e-1;"));
            Assert.Equal(1500m, new Parser().Run("return 1.5e3m;"));
        }

        public class Overloads
        {
            public string Of(int value) => "int";
            public string Of(DateTime value, int days = 0) => "date";
        }

        [Fact]
        public void Run_StructArgumentTakesTheOverloadOfItsType()
        {
            var parser = new Parser();
            parser.Parameters.Add("o", new Overloads());
            Assert.Equal("date", parser.Run("return o.Of(DateTime.Today);"));
        }

        [Fact]
        public void Run_IndexAssignmentAndNullConditionalAccess()
        {
            Assert.Equal(5, new Parser().Run(@"var d = new Dictionary<string, int>(); d[""a""] = 5; return d[""a""];"));
            Assert.Equal(7, new Parser().Run("var l = new List<int> { 7 }; return l?[0];"));
            Assert.Equal(3, new Parser().Run(@"bool c = true; return (c ? ""abc"" : ""z"").Length;"));
            Assert.Equal(3, new Parser().Run(@"bool c = true; return (c ? ""abc"" : ""z"")?.Length;"));
        }

        [Fact]
        public void Run_ExcludedBranchesDefineNothing()
        {
            var parser = new Parser();
            parser.Defines.Add("B");
            Assert.Equal(0, parser.Run("int r = 0;\n#if A\n#define C\n#if B\n#define D\nr = 2;\n#endif\n#endif\n#if C\nr += 1;\n#endif\n#if D\nr += 4;\n#endif\nreturn r;"));
        }

        [Fact]
        public void Run_FuncVariableServesAsPredicate()
        {
            Assert.Equal(5, new Parser().Run("() => { Func<int, bool> f = ((int x) => x > 3); var l = new List<int> { 1, 5 }; return l.Find(f); }"));
        }

        [Fact]
        public void Run_LambdaBodyOfNullGivesNull()
        {
            Assert.Null(new Parser().Run("() => null;"));
        }

        [Fact]
        public void Run_KeywordOrHexLiteralEndingTheExpression()
        {
            Assert.Equal(true, new Parser().Run("() => 1 == 1 && true"));
            Assert.Equal(17, new Parser().Run("(int x) => x + 0x10", 1));
        }
    }
}
