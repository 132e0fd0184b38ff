/*
 * Turns C#-like source text into System.Linq.Expressions trees, and through Compile and Run into
 * delegates and results. Parse and ParseAs push a fresh inline-parameter scope and call
 * ParseInternal, which tokenizes the text, reads any leading using lines and the lambda header,
 * and returns the body tokens. ParseStatementBlock then builds the body, sending each statement to
 * a keyword handler in _parseMethods or to ParseNextExpression. ParseNextExpression is a
 * precedence loop that routes operator tokens by category through _opTypeMethods and, for primary
 * operators, by text through _operatorMethods. Per-parse scopes such as locals, jump targets and
 * labels live in ParseInfo, while the checked flag, nesting counters, member-scope stack, inline
 * types and temp counter are instance fields that every parse on the instance shares. Lambdas
 * nested in the text are parsed recursively by ParseNested with a child ParseInfo.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Text;
using Sage.Lambda.Delegates;
using Sage.Lambda.Enumerations;
using Sage.Lambda.Exceptions;
using Sage.Lambda.Internal;

namespace Sage.Lambda
{
    /// <summary>
    /// Holds the dispatch tables built in the constructor and the mutable state that one parse
    /// threads through its recursive methods; the static GlobalParameters and Using are shared by
    /// every instance.
    /// </summary>
    public class Parser
    {
        #region Fields

        /// <summary>
        /// Maps an operator's category to its handler. ParseOperator indexes this directly, so
        /// every OperatorType a token can carry needs an entry, or the lookup throws
        /// KeyNotFoundException.
        /// </summary>
        private readonly Dictionary<OperatorType, ParseOperatorMethod> _opTypeMethods;
        /// <summary>
        /// Handlers for primary operators keyed by token text. They are consulted only after
        /// _opTypeMethods has routed an OperatorType.Primary token to ParsePrimaryOperator.
        /// </summary>
        private readonly Dictionary<string, ParseOperatorMethod> _operatorMethods;
        /// <summary>
        /// Statement keyword handlers. ParseNextStatement runs one when an identifier token matches
        /// a key, and ParseNextExpression stops at such a keyword so that the statement level can
        /// take it.
        /// </summary>
        private readonly Dictionary<string, ParseMethod> _parseMethods;

        /// <summary>
        /// Holds one dictionary per lambda being parsed. Parse, ParseAs, ParseNested and
        /// ParseNestedGeneric push it and pop it in their finally blocks. ParseInternal fills the
        /// top dictionary with the header's parameter names and types, and QueryParameterType reads
        /// it.
        /// </summary>
        private readonly Stack<Dictionary<string, Type>> _inlineParameterTypes = new Stack<Dictionary<string, Type>>();
        /// <summary>
        /// Caches short names resolved through the Using namespaces, so a later lookup of the same
        /// name skips the assembly scan; the cache lives as long as the instance, across parses.
        /// </summary>
        private readonly Dictionary<string, Type> _resolvedTypes = new Dictionary<string, Type>();
        /// <summary>
        /// Collects side assignments of a chained assignment such as a = b = c. The outermost
        /// ParseBinaryAssignOperator call clears it and emits it in a block ahead of its own
        /// result.
        /// </summary>
        private readonly List<Expression> _assignments = new List<Expression>();
        /// <summary>
        /// Holds the static types of expressions whose member access is being parsed. During a
        /// declaration, ParseReferredParameterOrType uses the top entry to infer the element type
        /// of a lambda parameter written without a type.
        /// </summary>
        private readonly Stack<Type> _memberScope = new Stack<Type>();

        /// <summary>
        /// True only while the parser is inside checked(...) or checked { }. GetConvert and
        /// ParseBinaryAssignOperator read it to emit overflow-checked nodes.
        /// </summary>
        private bool _checked;
        /// <summary>
        /// Nesting depth of ParseBinaryAssignOperator. Only depth 1 clears _assignments and wraps
        /// them into a block.
        /// </summary>
        private int _assignLevel;
        /// <summary>
        /// Nesting depth of ParseStatementBlock. Label checks run only when the outermost block
        /// (depth 1) finishes.
        /// </summary>
        private int _level;
        /// <summary>
        /// Counter read by GetNextTempId. It only increments and is never reset, so temp names stay
        /// distinct across all parses on one instance.
        /// </summary>
        private int _id;

        #endregion

        #region Internal Methods

        /// <summary>
        /// Throws a ParserException with the token and the calling member name when check is false;
        /// the compiler fills the caller through CallerMemberName. Callers often put a return after
        /// a failing Assert only to satisfy the compiler.
        /// </summary>
        internal static void Assert(bool check, string message, Token token, [CallerMemberName] string caller = null)
        {
            if (!check)
            {
                throw new ParserException(message, token, caller);
            }
        }

        /// <summary>
        /// Reports a failure over a whole token range. It rewinds the store, joins the values of
        /// all its tokens into one Expression-type token placed at the first token's start, and
        /// throws, so the message shows the full failing text.
        /// </summary>
        internal static void Assert(bool check, string message, TokenStore store, [CallerMemberName] string caller = null)
        {
            if (check)
            {
                return;
            }
            if (store == null)
            {
                throw new ParserException(message, null, caller);
            }
            // Rewinding consumes the store to its end; that does no harm because the method always
            // throws after this point.
            store.Reset();
            var stringBuilder = new StringBuilder();
            // Reads the position after Reset, so it is the first token's start, or store.Start
            // when the range has no tokens.
            var pos = store.Current?.StartPos ?? store.Start;
            while (store.Current != null)
            {
                stringBuilder.Append(store.CurrentValue);
                store.Next();
            }
            var expression = stringBuilder.ToString();
            // An empty range is reported as a single space, so the exception always carries some
            // expression text.
            if (string.IsNullOrEmpty(expression))
            {
                expression = ' '.ToString();
            }
            var token = new Token(pos, TokenType.Expression, null, expression);
            throw new ParserException(message, token, caller);
        }

        /// <summary>
        /// Produces names such as $$$$temp0$$$$, then $$$$temp1$$$$. They key hidden locals
        /// (enumerators, lock flags, initializer targets) in the same scope dictionaries as user
        /// variables, and each call gives a new name.
        /// </summary>
        private string GetNextTempId()
        {
            return $"$$$$temp{_id++}$$$$";
        }

        /// <summary>
        /// True for arrays and for types that implement the non-generic ICollection interface,
        /// which GetInterface finds by simple name. A type that implements only
        /// ICollection&lt;T&gt; gives false.
        /// </summary>
        private static bool IsCollectionType(Type type)
        {
            if (type == null)
            {
                throw new ArgumentNullException(nameof(type));
            }
            return type.IsArray || type.GetInterface("ICollection") != null;
        }

        /// <summary>
        /// Finds an element type in this order: array element type, string as itself, first
        /// argument of an implemented ICollection&lt;T&gt;, and otherwise the type itself. For
        /// example int[] gives int, List&lt;int&gt; gives int, and Dictionary&lt;string,int&gt;
        /// gives KeyValuePair&lt;string,int&gt;.
        /// </summary>
        private static Type GetCollectionType(Type type)
        {
            if (type == null)
            {
                throw new ArgumentNullException(nameof(type));
            }
            if (type.IsArray)
            {
                return type.GetElementType();
            }
            if (type == typeof(string))
            {
                return type;
            }
            var genericType = typeof(ICollection<>);
            var types = type.GetInterfaces();
            foreach (var x in types)
            {
                if (!x.IsGenericType)
                {
                    continue;
                }
                var type1 = x.GetGenericTypeDefinition();
                if (type1 != genericType)
                {
                    continue;
                }
                var types1 = x.GetGenericArguments();
                return types1[0];
            }
            return type;
        }

        /// <summary>
        /// Looks up the System.Convert method named after typeTo's TypeCode that takes typeFrom,
        /// e.g. typeTo int has code Int32 and gives Convert.ToInt32(typeFrom). Object, Empty and
        /// DBNull codes return null, and GetMethod returns null when no overload takes typeFrom.
        /// Callers use it as a fallback when no plain conversion node can be built.
        /// </summary>
        private static MethodInfo GetConversionMethod(Type typeTo, Type typeFrom)
        {
            var code = Type.GetTypeCode(typeTo);
            if (code == TypeCode.DBNull || code == TypeCode.Empty || code == TypeCode.Object)
            {
                return null;
            }
            var methodName = $"To{code}";
            return typeof(Convert).GetMethod(methodName, new[] { typeFrom });
        }

        /// <summary>
        /// Type names appear in the tree as a ConstantExpression whose Value is a Type, which
        /// ParseReferredParameterOrType produces. This recognises that form and extracts the Type,
        /// e.g. after parsing "int".
        /// </summary>
        private static bool TryGetConstantType(Expression expression, out Type type)
        {
            type = null;
            if (expression == null)
            {
                return false;
            }
            var constExpression = expression as ConstantExpression;
            if (constExpression != null)
            {
                var typeValue = constExpression.Value as Type;
                if (typeValue != null)
                {
                    type = typeValue;
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Recognises the shape that ParseConditionalMemberOperator builds: Condition(x == null,
        /// null constant, ...). Only the test operator, the test's right side and IfTrue are
        /// checked, so any conditional with that shape counts.
        /// </summary>
        private static bool IsNullPropagation(Expression expression)
        {
            return expression is ConditionalExpression conditional &&
                conditional.IfTrue is ConstantExpression ifTrue && ifTrue.Value == null &&
                conditional.Test.NodeType == ExpressionType.Equal &&
                conditional.Test is BinaryExpression test && test.Right is ConstantExpression right && right.Value == null;
        }

        /// <summary>
        /// Uses Expression.ConvertChecked while _checked is set, so narrowing numeric casts inside
        /// checked code throw OverflowException at run time. The cast selects the two-parameter
        /// Convert overload as the delegate.
        /// </summary>
        private Func<Expression, Type, UnaryExpression> GetConvert()
        {
            return _checked ? Expression.ConvertChecked : (Func<Expression, Type, UnaryExpression>)Expression.Convert;
        }

        /// <summary>
        /// Keys are token texts. "?." and "." share ParseMemberOperator, which itself branches on
        /// the text.
        /// </summary>
        private Dictionary<string, ParseOperatorMethod> GetOperatorMethods()
        {
            return new Dictionary<string, ParseOperatorMethod>
            {
                { "new", ParseNewOperator },
                { "nameof", ParseNameOfOperator },
                { "typeof", ParseTypeOfOperator },
                { "sizeof", ParseSizeOfOperator },
                { "?.", ParseMemberOperator },
                { ".", ParseMemberOperator }
            };
        }

        /// <summary>
        /// Binary and Assign share one handler, since both take a left operand and parse a right
        /// operand bounded by the operator's precedence. Unknown and Close yield null, which
        /// becomes ParseNextExpression's current expression.
        /// </summary>
        private Dictionary<OperatorType, ParseOperatorMethod> GetOpTypeMethods()
        {
            return new Dictionary<OperatorType, ParseOperatorMethod>
            {
                { OperatorType.Unknown, ParseNoneOperator },
                { OperatorType.Open, ParseOpenOperator },
                { OperatorType.Close, ParseNoneOperator },
                { OperatorType.PrefixUnary, ParsePrefixUnaryOperator },
                { OperatorType.PostUnary, ParsePostUnaryOperator },
                { OperatorType.Binary, ParseBinaryAssignOperator },
                { OperatorType.Conditional, ParseConditionalOperator },
                { OperatorType.Assign, ParseBinaryAssignOperator },
                { OperatorType.Primary, ParsePrimaryOperator }
            };
        }

        /// <summary>
        /// Keys must match identifier tokens exactly. ParseNextStatement looks each leading
        /// identifier up here.
        /// </summary>
        private Dictionary<string, ParseMethod> GetParseMethods()
        {
            return new Dictionary<string, ParseMethod>
            {
                { "break", ParseBreak },
                { "checked", ParseChecked },
                { "continue", ParseContinue },
                { "do", ParseDo },
                { "for", ParseFor },
                { "foreach", ParseForEach },
                { "goto", ParseGoto },
                { "if", ParseIf },
                { "lock", ParseLock },
                { "return", ParseReturn },
                { "switch", ParseSwitch },
                { "throw", ParseThrow },
                { "try", ParseTry },
                { "unchecked", ParseUnchecked },
                { "using", ParseUsing },
                { "while", ParseWhile }
            };
        }

        /// <summary>
        /// Declares a block variable for each entry of Variables, typed by the runtime type of its
        /// value, and returns assignments that copy that value in as a constant. Values are
        /// therefore fixed when the text is parsed, and later changes to Variables do not reach an
        /// existing tree. Adding a name that the scope already holds makes Dictionary.Add throw.
        /// </summary>
        private IEnumerable<Expression> InjectVariables(ParseInfo parseInfo)
        {
            if (parseInfo == null)
            {
                throw new ArgumentNullException(nameof(parseInfo));
            }
            var locals = parseInfo.LocalVariableStack.Peek();
            var expressions = new List<Expression>();
            foreach (var key in Variables.Keys)
            {
                var exprVariable = Expression.Variable(Variables[key].GetType(), key);
                locals.Add(key, exprVariable);
                expressions.Add((Expression)Expression.Assign(exprVariable, Expression.Constant(Variables[key])));
            }
            return expressions;
        }

        /// <summary>
        /// Converts each expression in place to type. It first tries Convert or ConvertChecked;
        /// when that throws because no conversion exists, it uses the matching System.Convert
        /// method, and it rethrows the first error when neither exists. For example, with type int
        /// the string constant "5" fails the plain conversion, and GetConversionMethod finds
        /// Convert.ToInt32(string).
        /// </summary>
        private List<Expression> MakeCompatible(Type type, List<Expression> expressions)
        {
            if (type == null)
            {
                throw new ArgumentNullException(nameof(type));
            }
            if (expressions == null)
            {
                throw new ArgumentNullException(nameof(expressions));
            }
            if (expressions.Count == 0)
            {
                return expressions;
            }
            for (var i = 0; i < expressions.Count; i++)
            {
                Expression value;
                var expression = expressions[i];
                if (expression.Type == type)
                {
                    continue;
                }
                try
                {
                    value = GetConvert()(expression, type);
                }
                catch
                {
                    var method = GetConversionMethod(type, expression.Type);
                    if (method == null)
                    {
                        throw;
                    }
                    value = Expression.Convert(expression, type, method);
                }
                expressions[i] = value;
            }
            return expressions;
        }

        /// <summary>
        /// Closes a generic type from a short name by appending the CLR arity suffix, e.g.
        /// "Dictionary" with [string, int] is looked up as "Dictionary`2" and closed over those two
        /// types. It returns null when the name is not found; it is passed to
        /// MethodUtils.MakeCompatible as a callback.
        /// </summary>
        private Type GetGenericType(string name, ICollection<Type> types)
        {
            if (string.IsNullOrEmpty(name))
            {
                throw new ArgumentNullException(nameof(name));
            }
            if (types == null)
            {
                throw new ArgumentNullException(nameof(types));
            }
            var styleName = $"{name}{'`'}{types.Count}";
            return QueryStaticType(styleName)?.MakeGenericType(types.ToArray());
        }

        /// <summary>
        /// Tries sources in order: Constants.SystemTypes, this instance's cache, Type.GetType, then
        /// each Using namespace prefixed to the name against every loaded assembly, then a last try
        /// that treats the part before the last dot as the assembly name. Only hits from the
        /// namespace scan are cached. For example "StringBuilder" with "System.Text" in Using
        /// resolves as System.Text.StringBuilder.
        /// </summary>
        private Type QueryStaticType(string typeName)
        {
            if (string.IsNullOrEmpty(typeName))
            {
                return null;
            }
            if (Constants.SystemTypes.ContainsKey(typeName))
            {
                return Constants.SystemTypes[typeName];
            }
            if (_resolvedTypes.ContainsKey(typeName))
            {
                return _resolvedTypes[typeName];
            }
            // Type.GetType with a name that is not assembly-qualified searches only the calling
            // assembly and the core library, so most user types fall through to the namespace
            // scan.
            var topType = Type.GetType(typeName);
            if (topType != null)
            {
                return topType;
            }
            var namespaceList = Using.NamespaceList;
            var assemblies = AppDomain.CurrentDomain.GetAssemblies();
            foreach (var include in namespaceList.Keys)
            {
                var topName = include + '.' + typeName;
                foreach (var currDomainAssembly in assemblies)
                {
                    topType = currDomainAssembly.GetType(topName, false);
                    if (topType != null)
                    {
                        _resolvedTypes[typeName] = topType;
                        return topType;
                    }
                }
            }
            // For "A.B.C" this asks Type.GetType for "A.B.C, A.B", i.e. a type whose namespace
            // prefix is also its assembly name.
            if (typeName.Contains(".") &&
                (topType = Type.GetType($"{typeName}, {typeName.Substring(0, typeName.LastIndexOf('.'))}")) != null)
            {
                return topType;
            }
            return null;
        }

        /// <summary>
        /// Looks in this instance's Parameters, then the static GlobalParameters, then the names
        /// declared in the current lambda's header. It returns null when none has the name, so the
        /// caller goes on to type lookup.
        /// </summary>
        private Type QueryParameterType(string parameterName)
        {
            if (Parameters.ContainsKey(parameterName))
            {
                return Parameters.GetParameterType(parameterName);
            }
            if (GlobalParameters.ContainsKey(parameterName))
            {
                return GlobalParameters.GetParameterType(parameterName);
            }
            var inlineParameterTypes = _inlineParameterTypes.Peek();
            return inlineParameterTypes?.ContainsKey(parameterName) == true ? inlineParameterTypes[parameterName] : null;
        }

        /// <summary>
        /// Picks a common type for two operands of different types: the first entry in expr1's
        /// ImplicitConversionMap list that also appears in expr2's list, so list order decides the
        /// choice. Failing that, a null literal takes the other operand's type when that is a
        /// reference type, e.g. null against string gives string. Otherwise it returns null.
        /// </summary>
        private static Type QueryImplicitConversionType(Expression expr1, Expression expr2)
        {
            if (Constants.ImplicitConversionMap.ContainsKey(expr1.Type) &&
                Constants.ImplicitConversionMap.ContainsKey(expr2.Type))
            {
                foreach (var type in Constants.ImplicitConversionMap[expr1.Type])
                {
                    if (Constants.ImplicitConversionMap[expr2.Type].Contains(type))
                    {
                        return type;
                    }
                }
            }
            var constExpr1 = expr1 as ConstantExpression;
            if (constExpr1 != null && constExpr1.Value == null && !expr2.Type.IsValueType)
            {
                return expr2.Type;
            }
            var constExpr2 = expr2 as ConstantExpression;
            if (constExpr2 != null && constExpr2.Value == null && !expr1.Type.IsValueType)
            {
                return expr1.Type;
            }
            return null;
        }

        #endregion

        #region Parse Methods

        /// <summary>
        /// Called with "if" as the current token. The parenthesised condition must already be bool,
        /// since no conversion is applied. A missing branch statement becomes Empty, and the result
        /// is a void IfThen or IfThenElse.
        /// </summary>
        private Expression ParseIf(TokenStore store, ParseInfo parseInfo)
        {
            ParseOpenParen(store);
            var ts1 = store.GetUntilOperatorClose();
            var test = ParseNextExpression(ts1, null, parseInfo);
            Assert(test != null, "Expected an expression.", ts1);
            Assert(test.Type == typeof(bool), "A boolean expression was expected.", ts1);
            var ifTrue = ParseNextStatement(store, parseInfo) ?? Expression.Empty();
            // At the end of input the null-propagating chain yields null, which becomes true here,
            // so the code returns without an else branch.
            if (!store?.CurrentValue?.Equals("else") ?? true)
            {
                return Expression.IfThen(test, ifTrue);
            }
            store.Next();
            var ifFalse = ParseNextStatement(store, parseInfo) ?? Expression.Empty();
            return Expression.IfThenElse(test, ifTrue, ifFalse);
        }

        /// <summary>
        /// Builds Loop(IfThenElse(test, body, break)). The JumpInfo pushed first lets break and
        /// continue inside the body find this loop. Their labels are created on demand, but a break
        /// label is always made here because the loop's else branch needs an exit.
        /// </summary>
        private Expression ParseWhile(TokenStore store, ParseInfo parseInfo)
        {
            parseInfo.JumpInfoStack.Push(new JumpInfo());
            ParseOpenParen(store);
            var inline = store.GetUntilOperatorClose();
            var test = ParseNextExpression(inline, null, parseInfo);
            // Also requires tokens after the condition, so that a body follows.
            Assert(test != null && store.Current != null, "Expected an expression.", inline);
            Assert(test.Type == typeof(bool), "A boolean expression was expected.", inline);
            var body = ParseNextStatement(store, parseInfo) ?? Expression.Empty();
            var jumpInfo = parseInfo.JumpInfoStack.Pop();
            if (jumpInfo.BreakLabel == null)
            {
                jumpInfo.BreakLabel = Expression.Label(Expression.Label());
            }
            // The continue label is given to Loop as its continue target, so a continue goes back
            // to the test.
            var loopExpression = Expression.Loop(
                Expression.IfThenElse(test, body, Expression.Break(jumpInfo.BreakLabel.Target)),
                jumpInfo.BreakLabel.Target, jumpInfo.ContinueLabel?.Target);
            return loopExpression;
        }

        /// <summary>
        /// Builds Loop(Block(body, continue label if any, IfThenElse(test, Empty, break))), so the
        /// body runs once before the test. A continue jumps to the label placed just before the
        /// test, which is why the label goes into the block instead of being given to Loop as its
        /// continue target.
        /// </summary>
        private Expression ParseDo(TokenStore store, ParseInfo parseInfo)
        {
            parseInfo.JumpInfoStack.Push(new JumpInfo());
            // Steps past "do" onto the body's first token.
            store.Next();
            var body = ParseNextStatement(store, parseInfo);
            if (body == null)
            {
                body = Expression.Empty();
            }
            Assert(store?.CurrentValue?.Equals("while") ?? false, string.Format("Expected '{0}'.", "while"), store.Current);
            ParseOpenParen(store);
            var inline = store.GetUntilOperatorClose();
            var test = ParseNextExpression(inline, null, parseInfo);
            Assert(test != null, "Expected an expression.", inline);
            Assert(test.Type == typeof(bool), "A boolean expression was expected.", inline);
            var jumpInfo = parseInfo.JumpInfoStack.Pop();
            if (jumpInfo.BreakLabel == null)
            {
                jumpInfo.BreakLabel = Expression.Label(Expression.Label());
            }
            var loopExpression = Expression.Loop(Expression.Block(body,
                   (Expression)jumpInfo.ContinueLabel ?? Expression.Empty(),
                   Expression.IfThenElse(test, Expression.Empty(), Expression.Break(jumpInfo.BreakLabel.Target))),
                   jumpInfo.BreakLabel.Target);
            return loopExpression;
        }

        /// <summary>
        /// Builds Block(locals, init, Loop(Block(IfThenElse(test, body, break), continue label,
        /// next))). The scope pushed first keeps variables declared in the initializer inside this
        /// block. With no test the loop can end only by break, return, goto or throw. For "for (var
        /// i = 0; i &lt; 3; i++)", i is declared in the scope and i &lt; 3 guards the body.
        /// </summary>
        private Expression ParseFor(TokenStore store, ParseInfo parseInfo)
        {
            parseInfo.LocalVariableStack.Push(new Dictionary<string, ParameterExpression>());
            parseInfo.JumpInfoStack.Push(new JumpInfo());
            ParseOpenParen(store);
            var inline = store.GetUntilOperatorClose();
            var initializer = ParseNextExpression(inline, Operator.SystemOperators[";"], parseInfo) ?? Expression.Empty();
            // The initializer must be followed by ';'; a null current token means the header ran
            // out first.
            if (inline.Current == null)
            {
                Assert(false, "Missing line ending ';'.", inline);
            }
            else
            {
                Assert(inline.CurrentValue?.Equals(";") ?? false, "Missing line ending ';'.", inline.Current);
            }
            inline.Next();
            var test = ParseNextExpression(inline, Operator.SystemOperators[";"], parseInfo);
            Assert(inline.CurrentValue.Equals(";"), "Missing line ending ';'.", inline.Current);
            inline.Next();
            var next = ParseNextExpression(inline, null, parseInfo);
            var body = ParseNextStatement(store, parseInfo) ?? Expression.Empty();
            var locals = parseInfo.LocalVariableStack.Pop();
            var jumpInfo = parseInfo.JumpInfoStack.Pop();
            if (jumpInfo.BreakLabel == null)
            {
                jumpInfo.BreakLabel = Expression.Label(Expression.Label());
            }
            var items = new List<Expression>();
            if (test != null)
            {
                body = Expression.IfThenElse(test, body, Expression.Break(jumpInfo.BreakLabel.Target));
            }
            items.Add(body);
            // The continue label goes after the body and before the iterator, so a continue still
            // runs the increment, as in C#.
            if (jumpInfo.ContinueLabel != null)
            {
                items.Add(jumpInfo.ContinueLabel);
            }
            if (next != null)
            {
                items.Add(next);
            }
            body = Expression.Loop(Expression.Block(items), jumpInfo.BreakLabel.Target);
            return Expression.Block(locals.Values, initializer, body);
        }

        /// <summary>
        /// Handles both checked(expr) and checked { ... }. The flag is set for the inner parse and
        /// reset to false in finally, so an exception cannot leave it set.
        /// </summary>
        private Expression ParseChecked(TokenStore store, ParseInfo parseInfo)
        {
            var token = store.Current;
            store.Next();
            Expression assign;
            if (store?.CurrentValue?.Equals("(") ?? false)
            {
                _checked = true;
                try
                {
                    var inline = store.GetUntilOperatorClose();
                    assign = ParseNextExpression(inline, null, parseInfo);
                }
                finally
                {
                    _checked = false;
                }
            }
            else
            {
                Assert(store?.CurrentValue?.Equals("{") ?? false, string.Format("Expecting a valid opening operator '{0}'.", "{"), store.Current ?? token);
                _checked = true;
                try
                {
                    assign = ParseNextStatement(store, parseInfo) ?? Expression.Empty();
                }
                finally
                {
                    _checked = false;
                }
            }
            return assign;
        }

        /// <summary>
        /// Saves the current flag and restores it afterwards, so unchecked code nested inside
        /// checked code resumes checked parsing when it ends.
        /// </summary>
        private Expression ParseUnchecked(TokenStore store, ParseInfo parseInfo)
        {
            var token = store.Current;
            var isChecked = _checked;
            store.Next();
            Expression assign;
            if (store?.CurrentValue?.Equals("(") ?? false)
            {
                _checked = false;
                try
                {
                    var inline = store.GetUntilOperatorClose();
                    assign = ParseNextExpression(inline, null, parseInfo);
                }
                finally
                {
                    _checked = isChecked;
                }
            }
            else
            {
                Assert(store?.CurrentValue?.Equals("{") ?? false, string.Format("Expecting a valid opening operator '{0}'.", "{"), store.Current ?? token);
                _checked = false;
                try
                {
                    assign = ParseNextStatement(store, parseInfo) ?? Expression.Empty();
                }
                finally
                {
                    _checked = isChecked;
                }
            }
            return assign;
        }

        /// <summary>
        /// Parses "Type name in collection" and builds Block(locals, e =
        /// collection.GetEnumerator(), Loop(if e.MoveNext() { name = (Type)e.Current; body } else
        /// break)). The type is read with types allowed and variables not. "var" gives typeof(Var),
        /// and the element type is then taken from MethodUtils.GetEnumeratorType of the
        /// collection's type.
        /// </summary>
        private Expression ParseForEach(TokenStore store, ParseInfo parseInfo)
        {
            parseInfo.LocalVariableStack.Push(new Dictionary<string, ParameterExpression>());
            parseInfo.JumpInfoStack.Push(new JumpInfo());
            Assert(store.Next() != null && store.CurrentValue.Equals("("), string.Format("Expecting a valid opening operator '{0}'.", "("), store.Current);
            var inline = store.GetUntilOperatorClose();
            // Reads only the loop variable's type; the variable's name is the next token.
            var initExpression = ParseReferredParameterOrType(inline, parseInfo, true, false, true);
            Assert(TryGetConstantType(initExpression, out var localType), "Unable to obtain the type information.", inline.Current);
            Assert(inline.Current != null && inline.Current.TokType == TokenType.Identifier, "Missing identifier value.", inline.Current);
            var localName = inline.Current.Value;
            var inToken = inline.Next();
            Assert(inToken != null && inToken.Value.Equals("in"), string.Format("Expected '{0}'.", "in"), inToken);
            inline.Next();
            var collectionExpression = ParseNextExpression(inline, null, parseInfo);
            Assert(collectionExpression != null, "Expected an expression.", inline);
            if (localType.Equals(typeof(Var)))
            {
                localType = MethodUtils.GetEnumeratorType(collectionExpression.Type);
                Assert(localType != null, string.Format("Unable to determine the implicit data type for variable '{0}'.", localName), inToken);
            }
            var localVariable = Expression.Variable(localType, localName);
            var collectionVariable = Expression.Variable(typeof(IEnumerator));
            parseInfo.LocalVariableStack.Peek().Add(localName, localVariable);
            parseInfo.LocalVariableStack.Peek().Add(GetNextTempId(), collectionVariable);
            // Prefers a GetEnumerator found by MethodUtils. Otherwise Expression.Call looks it up
            // by name and throws InvalidOperationException when the type has none.
            var method = MethodUtils.TryResolve("GetEnumerator", collectionExpression.Type, new List<Type>());
            if (method == null)
            {
                initExpression = Expression.Assign(collectionVariable, GetConvert()(Expression.Call(collectionExpression, "GetEnumerator", null), typeof(IEnumerator)));
            }
            else
            {
                initExpression = Expression.Assign(collectionVariable, GetConvert()(Expression.Call(collectionExpression, method), typeof(IEnumerator)));
            }
            var test = Expression.Call(collectionVariable, "MoveNext", null);
            // Current is read through the non-generic IEnumerator as object, so the conversion to
            // the loop variable's type unboxes or casts each element.
            collectionExpression = Expression.Assign(localVariable, GetConvert()(Expression.Property(collectionVariable, "Current"), localVariable.Type));
            var body = ParseNextStatement(store, parseInfo) ?? Expression.Empty();
            var locals = parseInfo.LocalVariableStack.Pop();
            var jumpInfo = parseInfo.JumpInfoStack.Pop();
            if (jumpInfo.BreakLabel == null)
            {
                jumpInfo.BreakLabel = Expression.Label(Expression.Label());
            }
            body = Expression.Loop(
                Expression.IfThenElse(test, Expression.Block(collectionExpression, body), Expression.Break(jumpInfo.BreakLabel.Target)),
                jumpInfo.BreakLabel.Target, jumpInfo.ContinueLabel?.Target);
            return Expression.Block(locals.Values, initExpression, body);
        }

        /// <summary>
        /// Needs some enclosing loop or switch. It creates the break label on the innermost
        /// JumpInfo the first time it is needed, and every later break in that construct reuses it.
        /// </summary>
        private static Expression ParseBreak(TokenStore store, ParseInfo parseInfo)
        {
            store.Next();
            // Next has already moved past the keyword, so PeekToken(-1) points the error at
            // "break" itself.
            Assert(parseInfo.JumpInfoStack.Count > 0, "No enclosing loop out of which to break or continue.", store.PeekToken(-1));
            var jumpInfo = parseInfo.JumpInfoStack.Peek();
            if (jumpInfo.BreakLabel == null)
            {
                jumpInfo.BreakLabel = Expression.Label(Expression.Label());
            }
            return Expression.Break(jumpInfo.BreakLabel.Target);
        }

        /// <summary>
        /// Same as ParseBreak for the continue label. Inside a switch the innermost JumpInfo
        /// already carries the enclosing loop's continue label, so continue reaches the loop.
        /// </summary>
        private static Expression ParseContinue(TokenStore store, ParseInfo parseInfo)
        {
            store.Next();
            Assert(parseInfo.JumpInfoStack.Count > 0, "No enclosing loop out of which to break or continue.", store.PeekToken(-1));
            var jumpInfo = parseInfo.JumpInfoStack.Peek();
            if (jumpInfo.ContinueLabel == null)
            {
                jumpInfo.ContinueLabel = Expression.Label(Expression.Label());
            }
            return Expression.Continue(jumpInfo.ContinueLabel.Target);
        }

        /// <summary>
        /// The JumpInfo pushed here gives the switch its own break label but starts from the
        /// enclosing loop's continue label. Case labels gather test values, and statements gather
        /// until the next label. Adjacent labels with no statements between them share one
        /// SwitchCase: "case 1: case 2: s;" matches 1 and 2. After default no further case is
        /// accepted.
        /// </summary>
        private Expression ParseSwitch(TokenStore store, ParseInfo parseInfo)
        {
            parseInfo.LocalVariableStack.Push(new Dictionary<string, ParameterExpression>());
            var outerJump = parseInfo.JumpInfoStack.Count > 0 ? parseInfo.JumpInfoStack.Peek() : null;
            parseInfo.JumpInfoStack.Push(new JumpInfo { ContinueLabel = outerJump?.ContinueLabel });
            Assert(store.Next() != null && store.CurrentValue.Equals("("), string.Format("Expecting a valid opening operator '{0}'.", "("), store.Current);
            var ts1 = store.GetUntilOperatorClose();
            var test = ParseNextExpression(ts1, null, parseInfo);
            Assert(test != null, "Expected an expression.", ts1);
            Assert(store.CurrentValue.Equals("{"), string.Format("Expecting a valid opening operator '{0}'.", "{"), store.Current);
            ts1 = store.GetUntilOperatorClose();
            var cases = new List<SwitchCase>();
            var statements = new List<Expression>();
            var tests = new List<Expression>();
            var isDefault = false;
            while (ts1.Current != null)
            {
                var token = ts1.Current;
                if (token.Value.Equals("case"))
                {
                    Assert(!isDefault, "Invalid syntax for case.", token);
                    // A new label closes the previous group only when it has both tests and
                    // statements; a group with tests but no statements keeps collecting, which is
                    // how stacked labels merge.
                    if (tests.Count > 0 && statements.Count > 0)
                    {
                        cases.Add(Expression.SwitchCase(Expression.Block(statements), tests));
                        statements.Clear();
                        tests.Clear();
                    }
                    ts1.Next();
                    tests.Add(ParseNextExpression(ts1, Operator.SystemOperators[":"], parseInfo));
                    Assert(ts1.CurrentValue.Equals(":") && ts1.Next() != null, string.Format("Expected '{0}'.", ":"), ts1.Current);
                }
                else if (token.Value.Equals("default"))
                {
                    isDefault = true;
                    if (tests.Count > 0 && statements.Count > 0)
                    {
                        cases.Add(Expression.SwitchCase(Expression.Block(statements), tests));
                        statements.Clear();
                        tests.Clear();
                    }
                    Assert(ts1.Next() != null && ts1.CurrentValue.Equals(":") && ts1.Next() != null,
                        string.Format("Expected '{0}'.", ":"), ts1.Current);
                }
                else
                {
                    var body = ParseNextStatement(ts1, parseInfo);
                    if (body != null)
                    {
                        statements.Add(body);
                    }
                }
            }
            Expression defaultBody = null;
            // A trailing group can serve both a case and default: for "case 3: default: s;", case
            // 3 is still open when default is read, so both receive the same statement block.
            if (statements.Count > 0)
            {
                if (tests.Count > 0)
                {
                    cases.Add(Expression.SwitchCase(Expression.Block(statements), tests));
                }
                if (isDefault)
                {
                    defaultBody = Expression.Block(statements);
                }
            }
            var locals = parseInfo.LocalVariableStack.Pop();
            var jumpInfo = parseInfo.JumpInfoStack.Pop();
            if (jumpInfo.BreakLabel == null)
            {
                jumpInfo.BreakLabel = Expression.Label(Expression.Label());
            }
            // If a continue in the switch created a label that the outer loop lacked, it is handed
            // back to the outer JumpInfo so that the loop places its target.
            if (outerJump != null && outerJump.ContinueLabel == null)
            {
                outerJump.ContinueLabel = jumpInfo.ContinueLabel;
            }
            var switchExpression = Expression.Switch(test, defaultBody, cases.ToArray());
            // The break label is placed after the switch, so break in a case lands just past it.
            return Expression.Block(locals.Values, switchExpression, jumpInfo.BreakLabel);
        }

        /// <summary>
        /// Looks the label up by name through parseInfo.GetLabel, so a goto may name a label that
        /// is defined later, and every goto to the same name gets the same target. A ';' must
        /// follow the name.
        /// </summary>
        private static Expression ParseGoto(TokenStore store, ParseInfo parseInfo)
        {
            Assert(store.Next() != null && store?.Current?.TokType == TokenType.Identifier, "Missing identifier value.", store.Current);
            var name = store.Current.Value;
            var label = parseInfo.GetLabel(name);
            Assert(store.Next()?.Value.Equals(";") ?? false, "Missing line ending ';'.", store.Current);
            store.Skip(";");
            return Expression.Goto(label.Target);
        }

        /// <summary>
        /// Lowers using (T x = expr) { body } to Block([x], x = expr, TryFinally(body,
        /// x.Dispose())). The header is parsed in a scope pushed here so that its one declared
        /// variable can be found again, and Dispose is resolved on that variable's static type. The
        /// scope is popped in finally, even on error.
        /// </summary>
        private Expression ParseUsing(TokenStore store, ParseInfo parseInfo)
        {
            var token = store.Current;
            Assert(store.Next() != null && store.CurrentValue.Equals("("), string.Format("Expecting a valid opening operator '{0}'.", "("), store.Current ?? token);
            parseInfo.LocalVariableStack.Push(new Dictionary<string, ParameterExpression>());
            try
            {
                var inline = store.GetUntilOperatorClose();
                var expressionCreate = ParseNextStatement(inline, parseInfo) ?? Expression.Empty();
                if (!(expressionCreate is BinaryExpression binaryCreate))
                {
                    Assert(false, "A variable assignment was expected.", inline);
                    return Expression.Empty();
                }
                if (expressionCreate.NodeType != ExpressionType.Assign)
                {
                    Assert(false, "A variable assignment was expected.", store.Current);
                }
                // ToString of a ParameterExpression gives its name, which is how the header's
                // variable is looked up in the scope.
                var varName = binaryCreate.Left.ToString();
                var parameterCreate = parseInfo.LocalVariableStack.Peek()[varName];
                var method = MethodUtils.TryResolve("Dispose", parameterCreate.Type, new List<Type>());
                var expression = Expression.Call(parameterCreate, method);
                Assert(store.Current != null && store.Current.Value.Equals("{"), string.Format("Expecting a valid opening operator '{0}'.", "{"), store.Current);
                inline = store.GetUntilOperatorClose();
                var expressionTry = ParseStatementBlock(inline, parseInfo, true) ?? Expression.Empty();
                var expressionTryFinally = Expression.TryFinally(expressionTry, expression);
                return Expression.Block(new List<ParameterExpression> { parameterCreate }, new List<Expression> { expressionCreate, expressionTryFinally });
            }
            finally
            {
                parseInfo.LocalVariableStack.Pop();
            }
        }

        /// <summary>
        /// Lowers lock (x) { body } the way C# does: flag = false; try { Monitor.Enter(x, ref
        /// flag); body } finally { if (flag) Monitor.Exit(x); }. The flag lives in a hidden temp
        /// local. The target is read by ParseReferredParameterOrType, so it must be a variable,
        /// parameter or type reference, not an arbitrary expression.
        /// </summary>
        private Expression ParseLock(TokenStore store, ParseInfo parseInfo)
        {
            Assert(store.Next() != null && store.CurrentValue.Equals("("), string.Format("Expecting a valid opening operator '{0}'.", "("), store.Current);
            Assert(store.Next() != null, "Unexpected end of the expression.", store.Current);
            var expr0 = ParseReferredParameterOrType(store, parseInfo, false, true, true);
            var variable = Expression.Variable(typeof(bool));
            var items1 = new List<Expression>();
            var items2 = new List<Expression>();
            parseInfo.LocalVariableStack.Push(new Dictionary<string, ParameterExpression> { { GetNextTempId(), variable } });
            items1.Add(Expression.Assign(variable, Expression.Constant(false)));
            // ParseReferredParameterOrType has moved past the target onto the closing parenthesis,
            // so one Next should land on '{'.
            Assert(store.Next() != null && store.CurrentValue.Equals("{"), string.Format("Expecting a valid opening operator '{0}'.", "{"), store.Current);
            var method = typeof(System.Threading.Monitor).GetMethod("Enter", new[] { typeof(object), typeof(bool).MakeByRefType() });
            items2.Add(Expression.Call(method, GetConvert()(expr0, typeof(object)), variable));
            items2.Add(ParseStatementBlock(store.GetUntilOperatorClose(), parseInfo, true) ?? Expression.Empty());
            method = typeof(System.Threading.Monitor).GetMethod("Exit", new[] { typeof(object) });
            items1.Add(Expression.TryFinally(
                Expression.Block(items2.ToArray()),
                Expression.IfThen(variable, Expression.Call(method, GetConvert()(expr0, typeof(object))))));
            return Expression.Block(parseInfo.LocalVariableStack.Pop().Values, items1.ToArray());
        }

        /// <summary>
        /// Reads a body block, any number of catch clauses and an optional finally. catch (T e)
        /// parses its header as a declaration in a new scope, and that one variable becomes the
        /// catch variable. A bare catch catches Exception. Without finally the result is TryCatch,
        /// which LINQ rejects when there are no handlers.
        /// </summary>
        private Expression ParseTry(TokenStore store, ParseInfo parseInfo)
        {
            var token = store.Next();
            Assert(token != null && token.Value.Equals("{"), string.Format("Expecting a valid opening operator '{0}'.", "("), token);
            var bodyExpression = ParseStatementBlock(store.GetUntilOperatorClose(), parseInfo, true) ?? Expression.Empty();
            var blocks = new List<CatchBlock>();
            while (store.Skip("catch"))
            {
                var isTyped = false;
                if (store.CurrentValue.Equals("("))
                {
                    isTyped = true;
                    parseInfo.LocalVariableStack.Push(new Dictionary<string, ParameterExpression>());
                    // "Exception e" without an initializer adds e to the scope and yields null,
                    // which is what this checks. "catch (Exception)" without a name yields a type
                    // constant and fails.
                    Assert(ParseNextExpression(store.GetUntilOperatorClose(), null, parseInfo) == null && parseInfo.LocalVariableStack.Peek().Count == 1,
                        "Invalid syntax for catch.", store.Current);
                }
                Assert(store.CurrentValue.Equals("{"), string.Format("Expecting a valid opening operator '{0}'.", "{"), store.Current);
                // Catch bodies, like the try body, are parsed as void, so their types agree, which
                // TryCatch requires.
                var catchBody = ParseStatementBlock(store.GetUntilOperatorClose(), parseInfo, true) ?? Expression.Empty();
                if (isTyped)
                {
                    var catchLocals = parseInfo.LocalVariableStack.Pop();
                    foreach (var key in catchLocals.Keys)
                    {
                        blocks.Add(Expression.Catch(catchLocals[key], catchBody));
                    }
                }
                else
                {
                    blocks.Add(Expression.Catch(typeof(Exception), catchBody));
                }
            }
            Expression finallyBody = null;
            if (store?.CurrentValue?.Equals("finally") ?? false)
            {
                token = store.Next();
                Assert(token != null && token.Value.Equals("{"), string.Format("Expecting a valid opening operator '{0}'.", "{"), token);
                finallyBody = ParseStatementBlock(store.GetUntilOperatorClose(), parseInfo, false) ?? Expression.Empty();
            }
            return finallyBody != null ? Expression.TryCatchFinally(bodyExpression, finallyBody, blocks.ToArray()) : Expression.TryCatch(bodyExpression, blocks.ToArray());
        }

        /// <summary>
        /// throw expr; throws its value. A bare throw; becomes Rethrow, which LINQ accepts only
        /// inside a catch block when the tree is compiled.
        /// </summary>
        private Expression ParseThrow(TokenStore store, ParseInfo parseInfo)
        {
            store.Next();
            var expression = ParseNextExpression(store, Operator.SystemOperators[";"], parseInfo);
            return expression != null ? Expression.Throw(expression) : Expression.Rethrow();
        }

        /// <summary>
        /// The first return decides the shared return label's type: void for a bare return,
        /// otherwise the value's type with its default as the label's value. ParseStatementBlock
        /// places the label at the end of the lambda's top block, so it forms the result. In "if
        /// (a) return 1; return 2;" both returns jump to an int label.
        /// </summary>
        private Expression ParseReturn(TokenStore store, ParseInfo parseInfo)
        {
            store.Next();
            var expression = ParseNextExpression(store, Operator.SystemOperators[";"], parseInfo);
            if (expression == null)
            {
                if (parseInfo.ReturnLabel == null)
                {
                    parseInfo.ReturnLabel = Expression.Label(Expression.Label());
                }
                return Expression.Return(parseInfo.ReturnLabel.Target);
            }
            if (parseInfo.ReturnLabel == null)
            {
                parseInfo.ReturnLabel = Expression.Label(Expression.Label(expression.Type), Expression.Default(expression.Type));
            }
            return Expression.Return(parseInfo.ReturnLabel.Target, expression);
        }

        /// <summary>
        /// Parses every statement in ts into one block. When this is the outermost scope, the
        /// Variables assignments come first. isVoid appends Empty so that the block's type is void.
        /// The return label is appended only when the scope stack is empty again, i.e. for the
        /// lambda's top block. A single expression with no locals is returned unwrapped.
        /// </summary>
        private Expression ParseStatementBlock(TokenStore ts, ParseInfo parseInfo, bool isVoid)
        {
            _level++;
            try
            {
                var expressions = new List<Expression>();
                // Uses parseInfo.InheritedVariables as this block's scope when it is set,
                // otherwise a new dictionary.
                parseInfo.LocalVariableStack.Push(parseInfo.InheritedVariables ?? new Dictionary<string, ParameterExpression>());
                if (parseInfo.LocalVariableStack.Count == 1 && Variables.Count > 0)
                {
                    expressions.AddRange(InjectVariables(parseInfo));
                }
                while (ts?.Current != null)
                {
                    var expression = ParseNextStatement(ts, parseInfo);
                    if (expression != null)
                    {
                        expressions.Add(expression);
                    }
                }
                if (isVoid && expressions.Count > 0 && expressions[expressions.Count - 1].Type != typeof(void))
                {
                    expressions.Add(Expression.Empty());
                }
                var locals = parseInfo.LocalVariableStack.Pop();
                // Unresolved labels are checked once, when the outermost block of the parse
                // finishes.
                if (_level == 1)
                {
                    parseInfo.CheckLabels();
                }
                if (parseInfo.LocalVariableStack.Count == 0 && parseInfo.ReturnLabel != null)
                {
                    expressions.Add(parseInfo.ReturnLabel);
                }
                if (expressions.Count == 0)
                {
                    return Expression.Empty();
                }
                if (expressions.Count == 1 && locals.Count == 0)
                {
                    return expressions[0];
                }
                // For a nested lambda's top block the collected locals are cleared, so the block
                // declares none of them.
                if (parseInfo.IsNested && parseInfo.LocalVariableStack.Count == 0)
                {
                    locals.Clear();
                }
                return Expression.Block(locals.Values, expressions.ToArray());
            }
            finally
            {
                _level--;
            }
        }

        /// <summary>
        /// A non-identifier token starts either a nested block ("{") or an expression ending at
        /// ';'. An identifier runs its keyword handler when it has one, and falls back to
        /// expression parsing when there is none or the handler returns null. One trailing ';' is
        /// then skipped if present, so the last statement may omit it.
        /// </summary>
        private Expression ParseNextStatement(TokenStore store, ParseInfo parseInfo)
        {
            var curr = store.Current;
            if (curr == null)
            {
                return null;
            }
            if (curr.TokType != TokenType.Identifier)
            {
                var expression = curr.Value?.Equals("{") == true ? ParseStatementBlock(store.GetUntilOperatorClose(), parseInfo, false) : ParseNextExpression(store, Operator.SystemOperators[";"], parseInfo);
                store.Skip(";");
                return expression;
            }
            var result = _parseMethods.ContainsKey(curr.Value) ? _parseMethods[curr.Value](store, parseInfo) : null;
            if (result == null)
            {
                result = curr.Value.Equals("{") ? ParseStatementBlock(store.GetUntilOperatorClose(), parseInfo, false) : ParseNextExpression(store, Operator.SystemOperators[";"], parseInfo);
            }
            store.Skip(";");
            return result;
        }

        #endregion

        #region Label Expression

        /// <summary>
        /// The current token is the keyword; this steps once and requires '('.
        /// </summary>
        private static Token ParseOpenParen(TokenStore store)
        {
            var token = store.Next();
            Assert(token != null && token.Value.Equals("("), string.Format("Expected an operator of '{0}'.", "("), token);
            return token;
        }

        /// <summary>
        /// Turns a literal token into a typed constant and accepts no operand before it. Integers
        /// use int.Parse and its siblings without a culture, while float, double and decimal use
        /// the invariant culture. A decimal with 'e' allows an exponent, e.g. "1e3" gives 1000. A
        /// parse failure such as an overflow becomes a ParserException at the token.
        /// </summary>
        private static Expression ParsePrimitiveType(Expression expression, Token token)
        {
            Assert(expression == null, "Expected a null expression.", token);
            try
            {
                switch (token.TokType)
                {
                    case TokenType.Int:
                        return Expression.Constant(int.Parse(token.Value));
                    case TokenType.UInt:
                        return Expression.Constant(uint.Parse(token.Value));
                    case TokenType.Long:
                        return Expression.Constant(long.Parse(token.Value));
                    case TokenType.ULong:
                        return Expression.Constant(ulong.Parse(token.Value));
                    case TokenType.Float:
                        return Expression.Constant(float.Parse(token.Value, System.Globalization.CultureInfo.InvariantCulture));
                    case TokenType.Double:
                        return Expression.Constant(double.Parse(token.Value, System.Globalization.CultureInfo.InvariantCulture));
                    case TokenType.Decimal:
                        return Expression.Constant(token.Value.Contains("e") || token.Value.Contains("E")
                            ? decimal.Parse(token.Value, System.Globalization.NumberStyles.AllowExponent | System.Globalization.NumberStyles.AllowDecimalPoint, System.Globalization.CultureInfo.InvariantCulture)
                            : decimal.Parse(token.Value, System.Globalization.NumberStyles.Number, System.Globalization.CultureInfo.InvariantCulture));
                    case TokenType.Bool:
                        return Expression.Constant(bool.Parse(token.Value));
                    case TokenType.Text:
                        return Expression.Constant(token.Value);
                    case TokenType.Char:
                        return Expression.Constant(char.Parse(token.Value));
                }
            }
            catch (Exception ex)
            {
                Assert(false, ex.Message, token);
            }
            return null;
        }

        /// <summary>
        /// "name:" defines a label through parseInfo.DefineLabel and consumes the colon.
        /// </summary>
        private static Expression ParseLabel(TokenStore store, ParseInfo parseInfo)
        {
            var name = store.Current;
            store.Next();
            store.Skip(":");
            return parseInfo.DefineLabel(name);
        }

        /// <summary>
        /// Has two roles. After a type constant, the identifiers that follow are declarations, e.g.
        /// "int a = 1, b;" adds a and b to the top scope and returns the single assignment to a.
        /// Otherwise it checks for a label and then resolves the name through
        /// ParseReferredParameterOrType. A declared name that already resolves to a variable is an
        /// error.
        /// </summary>
        private Expression ParseIdentifier(TokenStore store, ParseInfo parseInfo, Expression expression)
        {
            if (TryGetConstantType(expression, out var localType))
            {
                var topScope = parseInfo.LocalVariableStack.Peek();
                var expressions = new List<Expression>();
                while (store.Current != null)
                {
                    Assert(store.Current.TokType == TokenType.Identifier, "Missing identifier value.", store.Current);
                    var localName = store.Current.Value;
                    var localVariable = Expression.Variable(localType, localName);
                    Assert(parseInfo.GetReferredVariable(localName) == null, string.Format("Variable '{0}' is already defined in the current scope.", localName), store.Current);
                    topScope.Add(localName, localVariable);
                    store.Next();
                    // In a ref or out argument the declared variable itself becomes the result, so
                    // "out int n" passes n by reference.
                    if (parseInfo.InRefOrOut)
                    {
                        expression = localVariable;
                    }
                    if (store.Skip("="))
                    {
                        // "int[] a = { 1, 2 }" converts each element to the element type and
                        // builds NewArrayInit.
                        if (localVariable.Type.IsArray && store.Current.TokType == TokenType.Operator && store.CurrentValue.Equals("{"))
                        {
                            var collectionType = GetCollectionType(localVariable.Type);
                            var parameters = MakeCompatible(collectionType, ParseParameters(store, parseInfo, null));
                            expression = Expression.NewArrayInit(collectionType, parameters);
                        }
                        else
                        {
                            // The initializer is bounded by the comma's precedence, so "int a = 1,
                            // b = 2" ends a's value at the comma.
                            expression = ParseNextExpression(store, Operator.SystemOperators[","], parseInfo);
                            if (store.Current != null)
                            {
                                Assert(store?.CurrentValue?.Equals(",") == true || store?.CurrentValue?.Equals(";") == true,
                                    "Missing line ending ';'.", store.PeekToken(-1));
                            }
                        }
                        Assert(expression != null, "Expected an expression.", store.Current);
                        if (expression.Type != localType)
                        {
                            // For var, the variable is recreated with the initializer's type and
                            // replaces the placeholder in the scope, e.g. "var s = \"x\"" declares
                            // a string. A var without an initializer keeps the Var type.
                            if (localType.Equals(typeof(Var)))
                            {
                                localType = expression.Type;
                                localVariable = Expression.Variable(localType, localName);
                                topScope[localName] = localVariable;
                            }
                            else
                            {
                                expression = GetConvert()(expression, localType);
                            }
                        }
                        expressions.Add(Expression.Assign(localVariable, expression));
                    }
                    if (store.Current == null || store.Current.Value.Equals(";"))
                    {
                        break;
                    }
                    // If the name after a comma resolves as a type, the loop stops so that this
                    // type starts a new declaration, as in a lambda header "(int a, string b)".
                    if (store.Skip(","))
                    {
                        var next = store.Current;
                        Assert(next.TokType == TokenType.Identifier, "Missing identifier value.", next);
                        if (QueryStaticType(next.Value) != null)
                        {
                            break;
                        }
                    }
                }
                if (expressions.Count == 0)
                {
                    // Without initializers only a ref or out context returns the variable. A plain
                    // declaration returns null, and the statement level discards it.
                    return parseInfo.InRefOrOut ? expression : null;
                }
                return expressions.Count == 1 ? expressions[0] : Expression.Block(expressions);
            }
            // An identifier followed by ':' is a label, except inside the true branch of ?:, where
            // the ':' belongs to the conditional.
            if (!parseInfo.IsConditional)
            {
                if (store.PeekToken(1)?.Value?.Equals(":") ?? false)
                {
                    return ParseLabel(store, parseInfo);
                }
            }
            // Requires no expression before the name, so two adjacent operands such as "a b" are
            // rejected here.
            Assert(expression == null && (expression = ParseReferredParameterOrType(store, parseInfo, true, true, true)) != null, "Expected an expression.", store.Current);
            return expression;
        }

        #endregion

        #region Operators

        /// <summary>
        /// Used for Unknown and Close operators: it yields null in place of the current expression.
        /// </summary>
        private static Expression ParseNoneOperator(TokenStore store, ParseInfo parseInfo, Expression expression, Token token)
        {
            return null;
        }

        /// <summary>
        /// Handles "(", "[" and "?[". For "(" the cases are: after an expression, a delegate
        /// invocation; before a lambda, a nested lambda; a parenthesised type before a lambda, a
        /// lambda of that delegate type; a parenthesised type before an operand, a cast; otherwise
        /// grouping.
        /// </summary>
        private Expression ParseOpenOperator(TokenStore store, ParseInfo parseInfo, Expression expression, Token token)
        {
            if (token.Value.Equals("("))
            {
                if (expression != null)
                {
                    var types = new List<Type>();
                    var expressions = ParseParameters(store, parseInfo, types);
                    return Expression.Invoke(expression, expressions.ToArray());
                }
                if (!parseInfo.InDeclaration && store.PeekLambda())
                {
                    var ts = store.GetLambda();
                    return ParseNested(parseInfo, ts.RawString);
                }
                expression = ParseNextExpression(store.GetUntilOperatorClose(), null, parseInfo);
                if (TryGetConstantType(expression, out var expressionType))
                {
                    if (store.PeekLambda())
                    {
                        var ts = store.GetLambda();
                        // Reflection is needed because the delegate type is known only at run
                        // time. For example "(Func<int,int>)(x => x + 1)" yields an
                        // Expression<Func<int,int>>.
                        return (Expression)typeof(Parser).GetMethod("ParseNestedGeneric", BindingFlags.Instance | BindingFlags.NonPublic)
                            .MakeGenericMethod(new[] { expressionType }).Invoke(this,
                                new object[] { parseInfo, ts.RawString });
                    }
                    // The cast's operand stops at any operator whose precedence value is at least
                    // that of "(T)". With nothing to cast, the expression stays the type constant.
                    var lastExper = ParseNextExpression(store, Operator.SystemOperators["(T)"], parseInfo);
                    try
                    {
                        if (lastExper != null)
                        {
                            expression = GetConvert().Invoke(lastExper, expressionType);
                        }
                    }
                    catch
                    {
                        // Uses the same fallback as MakeCompatible, so (int)"42" compiles to
                        // Convert.ToInt32("42") and yields 42 at run time.
                        var method = GetConversionMethod(expressionType, lastExper.Type);
                        if (method == null)
                        {
                            throw;
                        }
                        expression = Expression.Convert(lastExper, expressionType, method);
                    }
                }
                return expression;
            }
            // "?" followed by "[" is null-conditional indexing, a?[i].
            var isConditional = token.Value.Equals("?");
            if (isConditional)
            {
                token = store.Next();
            }
            // Indexing uses get_Chars for strings and the operator's overload name otherwise. With
            // "=" after the brackets it becomes a write: SetValue(value, indexes) on types with
            // any SetValue method, arrays included, and otherwise set_Item(indexes, value). When
            // no method resolves, ArrayIndex is used.
            if (token.Value.Equals("["))
            {
                Assert(expression != null, "Expected an expression.", token);
                var types1 = new List<Type>();
                var expressions1 = ParseParameters(store, parseInfo, types1);
                var oper = expression.Type.Equals(typeof(string)) ? "get_Chars" : token.Op.OverloadName;
                // Dictionaries are excluded, since GetCollectionType would give KeyValuePair and
                // not the value type.
                var elemenType = IsCollectionType(expression.Type) && expression.Type.GetInterface("IDictionary") == null ? GetCollectionType(expression.Type) : null;
                if (string.Equals(store.Current?.Value, "="))
                {
                    store.Next();
                    var setExpression = ParseNextExpression(store, null, parseInfo);
                    if (elemenType != null && setExpression.Type != elemenType)
                    {
                        setExpression = Expression.Convert(setExpression, elemenType);
                    }
                    if (expression.Type.GetMethods().Any(m => m.Name.Equals("SetValue")))
                    {
                        types1.Insert(0, setExpression.Type);
                        expressions1.Insert(0, setExpression);
                        oper = "SetValue";
                    }
                    else
                    {
                        types1.Add(setExpression.Type);
                        expressions1.Add(setExpression);
                        oper = "set_Item";
                    }
                }
                var resolvedMethod = MethodUtils.TryResolve(oper, expression.Type, types1.ToArray());
                var elemType = expression.Type.GetElementType();
                Expression methodCallExpression;
                if (resolvedMethod == null)
                {
                    methodCallExpression = Expression.ArrayIndex(expression, expressions1);
                }
                else
                {
                    MethodUtils.MakeCompatible(resolvedMethod.GetParameters(), expressions1, GetGenericType);
                    methodCallExpression = Expression.Call(expression, resolvedMethod, expressions1);
                    // Only arrays have an element type here. For other types GetElementType is
                    // null, GetConversionMethod sees TypeCode Empty and returns null, and no
                    // conversion is added.
                    if (methodCallExpression.Type != typeof(void) && methodCallExpression.Type != elemType)
                    {
                        var method1 = GetConversionMethod(elemType, methodCallExpression.Type);
                        if (method1 != null)
                        {
                            methodCallExpression = Expression.Call(method1, methodCallExpression);
                        }
                        else if (elemType != null)
                        {
                            methodCallExpression = Expression.Convert(methodCallExpression, elemType);
                        }
                    }
                }
                // a?[i] becomes a == null ? null : a[i]. A value-type result is widened to
                // Nullable so that the null branch fits, e.g. int becomes int?.
                if (isConditional)
                {
                    // ReSharper disable once PossibleNullReferenceException
                    var test = Expression.Equal(expression, Expression.Constant(null));
                    elemType = methodCallExpression.Type;
                    if (elemType.IsValueType)
                    {
                        elemType = typeof(Nullable<>).MakeGenericType(elemType);
                        methodCallExpression = GetConvert()(methodCallExpression, elemType);
                    }
                    var ifTrue = Expression.Constant(null, elemType);
                    return Expression.Condition(test, ifTrue, methodCallExpression, elemType);
                }
                return methodCallExpression;
            }
            Assert(false, "Expected an expression.", token);
            return null;
        }

        /// <summary>
        /// Parses the operand with the operator's own precedence, so only the tightly bound operand
        /// is taken. '!' requires a bool operand. A user overload is searched by the operator's
        /// overload name and passed with the operand to the operator's factory.
        /// </summary>
        private Expression ParsePrefixUnaryOperator(TokenStore store, ParseInfo parseInfo, Expression expression, Token token)
        {
            Assert(expression == null && store.Next() != null, "Unexpected end of the expression.", token);
            var expr = ParseNextExpression(store, token.Op, parseInfo);
            if (token.Value.Equals("!") && !expr.Type.Equals(typeof(bool)))
            {
                Assert(false, "A boolean expression was expected.", token);
            }
            Assert(expr != null, "Expected an expression.", store.Current);
            var resolvedMethod = token.Op.OverloadName == null ? null : MethodUtils.TryResolve(token.Op.OverloadName, expr.Type, new[] { expr.Type });
            return ((UnaryMethodFactory)token.Op.ExpCall)(expr, resolvedMethod);
        }

        /// <summary>
        /// A postfix operator such as x++ applies to the expression already parsed, resolving an
        /// overload the same way as the prefix form.
        /// </summary>
        private static Expression ParsePostUnaryOperator(TokenStore store, ParseInfo parseInfo, Expression expression, Token token)
        {
            Assert(expression != null, "Expected an expression.", token);
            var resolvedMethod = token.Op.OverloadName == null ? null : MethodUtils.TryResolve(token.Op.OverloadName, expression.Type, new[] { expression.Type });
            return ((UnaryMethodFactory)token.Op.ExpCall)(expression, resolvedMethod);
        }

        /// <summary>
        /// Parses the right operand up to this operator's precedence. For a = b = c the first pass
        /// stops at the second '='. The loop's recursive call builds b = c at depth 2 and records
        /// it, and depth 1 then builds a = b and returns Block(b = c, a = b), so a receives b's new
        /// value. The counter is restored in finally.
        /// </summary>
        private Expression ParseBinaryAssignOperator(TokenStore store, ParseInfo parseInfo, Expression expression, Token token)
        {
            _assignLevel++;
            if (_assignLevel == 1)
            {
                _assignments.Clear();
            }
            try
            {
                Assert(expression != null && store.Next() != null, "Unexpected end of the expression.", token);
                var expr = ParseNextExpression(store, token.Op, parseInfo);
                Assert(expr != null, "Unexpected end of the expression.", token);
                while (store.Current?.Value.Equals("=") ?? false)
                {
                    var x = ParseBinaryAssignOperator(store, parseInfo, expr, token);
                    _assignments.Add(x);
                }
                // "is null" becomes an equality test with the null constant, and "is T" becomes
                // TypeIs. "as T" becomes TypeAs; both need a type constant on the right.
                if (token.Value.Equals("is"))
                {
                    var constExpr = expr as ConstantExpression;
                    if (constExpr != null && constExpr.Value == null)
                    {
                        return Expression.Equal(expression, expr);
                    }
                    Assert(TryGetConstantType(expr, out var exprType), "Unable to obtain the type information.", token);
                    return Expression.TypeIs(expression, exprType);
                }
                if (token.Value.Equals("as"))
                {
                    Assert(TryGetConstantType(expr, out var exprType), "Unable to obtain the type information.", token);
                    return Expression.TypeAs(expression, exprType);
                }
                MethodInfo resolvedMethod = null;
                // String concatenation turns the non-string side into a string with its ToString
                // method and joins the two with string.Concat(string, string), e.g. "n=" + 5
                // becomes Concat("n=", 5.ToString()).
                if (token.Value.Equals("+") && (expression.Type == typeof(string) || expr.Type == typeof(string)))
                {
                    if (expression.Type != typeof(string))
                    {
                        var convert = MethodUtils.TryResolve("ToString", expression.Type, new List<Type>());
                        expression = Expression.Call(expression, convert);
                    }
                    if (expr.Type != typeof(string))
                    {
                        var convert = MethodUtils.TryResolve("ToString", expr.Type, new List<Type>());
                        expr = Expression.Call(expr, convert);
                    }
                    resolvedMethod = typeof(string).GetMethod("Concat", new[] { typeof(string), typeof(string) });
                }
                else if (token.Op.OverloadName != null &&
                    (resolvedMethod = expression.Type.GetMethod(token.Op.OverloadName, new[] { expression.Type, expr.Type })) == null)
                {
                    resolvedMethod = expr.Type.GetMethod(token.Op.OverloadName, new[] { expression.Type, expr.Type });
                }
                // With no operator method, operands are converted to any types the operator
                // requires. Operators that need equal operand types widen both to the type
                // QueryImplicitConversionType picks, or else convert the right operand to the
                // left's type; e.g. for s == null with s a string, the null constant is typed
                // string.
                if (resolvedMethod == null)
                {
                    if (token.Op.Required1stType != null)
                    {
                        expression = GetConvert().Invoke(expression, token.Op.Required1stType);
                    }
                    if (token.Op.Required2ndType != null)
                    {
                        expr = GetConvert().Invoke(expr, token.Op.Required2ndType);
                    }
                    if (token.Op.RequiredOpType == RequiredOperandType.Same && expression.Type != expr.Type)
                    {
                        var dataType = QueryImplicitConversionType(expression, expr);
                        if (dataType != null)
                        {
                            if (expression.Type != dataType)
                            {
                                expression = GetConvert().Invoke(expression, dataType);
                            }
                            if (expr.Type != dataType)
                            {
                                expr = GetConvert().Invoke(expr, dataType);
                            }
                        }
                        else
                        {
                            expr = GetConvert().Invoke(expr, expression.Type);
                        }
                    }
                }
                Expression expressionCreate;
                if (token.Op.ExpCall is BinaryExpressionFactory method1)
                {
                    expressionCreate = method1(expression, expr);
                }
                else if (token.Op.ExpCall is BinaryMethodFactory method)
                {
                    // Inside checked code an operator that has a checked variant uses it, e.g. an
                    // addition that throws on overflow.
                    if (_checked && Operator.CheckedOperators.ContainsKey(method))
                    {
                        expressionCreate = Operator.CheckedOperators[method](expression, expr, resolvedMethod);
                    }
                    else if (expr.Type.IsEnum)
                    {
                        var ctype = expr.Type;
                        expression = Expression.Convert(expression, typeof(int));
                        expr = Expression.Convert(expr, typeof(int));
                        expressionCreate = Expression.Convert(method(expression, expr, resolvedMethod), ctype);
                    }
                    else
                    {
                        expressionCreate = method(expression, expr, resolvedMethod);
                    }
                }
                else
                {
                    expressionCreate = ((LiftableBinaryMethodFactory)token.Op.ExpCall).Invoke(expression, expr, false, resolvedMethod);
                }
                // A nested call in an assignment chain returns its bare node; only the outermost
                // call adds the collected side assignments.
                if (_assignLevel > 1)
                {
                    return expressionCreate;
                }
                if (_assignments.Count > 0)
                {
                    _assignments.Add(expressionCreate);
                    return Expression.Block(_assignments);
                }
                return expressionCreate;
            }
            finally
            {
                _assignLevel--;
            }
        }

        /// <summary>
        /// The true branch is parsed with IsConditional set, so "c ? a : b" does not read "a :" as
        /// a label. Branches of different types are unified when possible, e.g. c ? "s" : null
        /// types the null as string. A non-bool condition is converted, through Convert.ToBoolean
        /// when one exists for its type (an int 0 gives false).
        /// </summary>
        private Expression ParseConditionalOperator(TokenStore store, ParseInfo parseInfo, Expression expression, Token token)
        {
            Assert(expression != null && store.Next() != null, "Expected an expression.", token);
            parseInfo.IsConditional = true;
            var expr1 = ParseNextExpression(store, token.Op, parseInfo);
            parseInfo.IsConditional = false;
            Assert(expr1 != null, "Expected an expression.", token);
            Assert(store.CurrentValue.Equals(":") && store.Next() != null, string.Format("Expected '{0}'.", ":"), token);
            var expr2 = ParseNextExpression(store, token.Op, parseInfo);
            Assert(expr2 != null, "Expected an expression.", token);
            if (expr1.Type != expr2.Type)
            {
                var type = QueryImplicitConversionType(expr1, expr2);
                if (type != null)
                {
                    if (expr1.Type != type)
                    {
                        expr1 = GetConvert().Invoke(expr1, type);
                    }
                    if (expr2.Type != type)
                    {
                        expr2 = GetConvert().Invoke(expr2, type);
                    }
                }
            }
            if (expression.Type != typeof(bool))
            {
                var method = GetConversionMethod(typeof(bool), expression.Type);
                expression = method != null ? Expression.Convert(expression, typeof(bool), method) : Expression.Convert(expression, typeof(bool));
            }
            return Expression.Condition(expression, expr1, expr2);
        }

        /// <summary>
        /// Handles an initializer after new T(...). The new object goes into a hidden local; "[k] =
        /// v" calls set_Item(k, v) and "Name = v" assigns a public instance property. For
        /// DynamicObject, "Name = v" becomes set_Item("Name", v). The block ends with the local, so
        /// its value is the object, e.g. new Dictionary&lt;string,int&gt; { ["a"] = 1 }.
        /// </summary>
        private Expression ParseNewInitialize(TokenStore store, ParseInfo parseInfo, Expression expression)
        {
            Assert(store?.CurrentValue?.Equals("{") ?? false, string.Format("Expecting a valid opening operator '{0}'.", "{"), store.Current);
            parseInfo.LocalVariableStack.Push(new Dictionary<string, ParameterExpression>());
            var newType = ((NewExpression)expression).Type;
            var expressions = new List<Expression>();
            var ts1 = store.GetUntilOperatorClose();
            var newVariable = Expression.Variable(newType);
            parseInfo.LocalVariableStack.Peek().Add(GetNextTempId(), newVariable);
            expressions.Add(Expression.Assign(newVariable, expression));
            while (ts1.Current != null)
            {
                if (ts1.Current.Value.Equals("["))
                {
                    var ts2 = ts1.GetUntilOperatorClose();
                    var codeExpression1 = ParseNextExpression(ts2, null, parseInfo);
                    Assert(ts1.Current != null && ts1.Current.Value.Equals("="), string.Format("Expected '{0}'.", "="), ts1.Current);
                    ts1.Skip("=");
                    var codeExpression2 = ParseNextExpression(ts1, Operator.SystemOperators[","], parseInfo);
                    var parameters = new List<Expression> { codeExpression1, codeExpression2 };
                    var types = new List<Type> { codeExpression1.Type, codeExpression2.Type };
                    var itemMethod = MethodUtils.TryResolve("set_Item", expression.Type, types.ToArray());
                    Assert(itemMethod != null, "Unable to obtain the method information.", store.Current);
                    MethodUtils.MakeCompatible(itemMethod.GetParameters(), parameters, GetGenericType);
                    expressions.Add(Expression.Call(newVariable, itemMethod, parameters.ToArray()));
                }
                else
                {
                    Assert(ts1.Current.TokType == TokenType.Identifier, "Missing identifier value.", ts1.Current);
                    var token = ts1.Current;
                    if (!newType.Equals(typeof(DynamicObject)))
                    {
                        var property = newType.GetProperty(token.Value, BindingFlags.Instance | BindingFlags.Public);
                        Assert(property != null, "Unable to obtain the property information.", ts1.Current);
                        var expression1 = Expression.Property(newVariable, property);
                        token = ts1.Next();
                        Assert(token != null && token.Value.Equals("="), string.Format("Expected '{0}'.", "="), ts1.Current);
                        ts1.Skip("=");
                        var codeExpression2 = ParseNextExpression(ts1, Operator.SystemOperators[","], parseInfo);
                        expressions.Add(Expression.Assign(expression1, codeExpression2));
                    }
                    else
                    {
                        var types = new List<Type> { typeof(string) };
                        var parameters = new List<Expression> { Expression.Constant(token.Value) };
                        token = ts1.Next();
                        Assert(token != null && token.Value.Equals("="), string.Format("Expected '{0}'.", "="), store.Current);
                        ts1.Skip("=");
                        var codeExpression2 = ParseNextExpression(ts1, Operator.SystemOperators[","], parseInfo);
                        types.Add(codeExpression2.Type);
                        parameters.Add(codeExpression2);
                        var itemMethod = MethodUtils.TryResolve("set_Item", expression.Type, types.ToArray());
                        Assert(itemMethod != null, "Unable to obtain the method information.", store.Current);
                        MethodUtils.MakeCompatible(itemMethod.GetParameters(), parameters, GetGenericType);
                        expressions.Add(Expression.Call(newVariable, itemMethod, parameters.ToArray()));
                    }
                }
                ts1.Skip(",");
            }
            expressions.Add(newVariable);
            return Expression.Block(parseInfo.LocalVariableStack.Pop().Values, expressions);
        }

        /// <summary>
        /// Reads the type without variables or array suffixes, then either constructor arguments in
        /// "(" or array brackets. A "{" after the arguments is an object initializer when it opens
        /// with "[" or "name ="; otherwise its items are converted to the element type and passed
        /// as one more constructor argument, an array.
        /// </summary>
        private Expression ParseNewOperator(TokenStore store, ParseInfo parseInfo, Expression expression, Token token)
        {
            Assert(expression == null && store.Next() != null && store.Current.TokType == TokenType.Identifier, "Missing identifier value.", token);
            Assert((expression = ParseReferredParameterOrType(store, parseInfo, true, false, false)) != null, "Expected an expression.", token);
            var type = (Type)((ConstantExpression)expression).Value;
            var exprType = GetCollectionType(type);
            token = store.Current;
            Assert(token != null && (token.Value.Equals("(") || token.Value.Equals("{") || token.Value.Equals("[")),
                "Missing open operator '[ or { or ('.", store.Current);
            if (token.Value.Equals("(") || token.Value.Equals("{"))
            {
                var types = new List<Type>();
                var parameters = new List<Expression>();
                var isInit = false;
                if (token.Value.Equals("("))
                {
                    parameters = ParseParameters(store, parseInfo, types);
                }
                if (store?.CurrentValue?.Equals("{") ?? false)
                {
                    var t = store?.PeekToken(1);
                    isInit = t != null && (t.Value.Equals("[") ||
                        (t.TokType == TokenType.Identifier && store?.PeekToken(2)?.Value.Equals("=") == true));
                    if (!isInit)
                    {
                        var newInitExpressions = MakeCompatible(exprType, ParseParameters(store, parseInfo, null));
                        if (newInitExpressions.Count > 0)
                        {
                            var arrayInitExpression = Expression.NewArrayInit(exprType, newInitExpressions);
                            parameters.Add(arrayInitExpression);
                            types.Add(arrayInitExpression.Type);
                        }
                    }
                }
                // The constructor is looked up with the collected argument types, including the
                // array type of any brace list.
                var ctor = type.GetConstructor(BindingFlags.Public | BindingFlags.Instance, null, types.ToArray(), null);
                Assert(ctor != null, "Unable to obtain the constructor information.", store.Current);
                MethodUtils.MakeCompatible(ctor.GetParameters(), parameters, GetGenericType);
                var expressionCreate = Expression.New(ctor, parameters.ToArray());
                return isInit ? ParseNewInitialize(store, parseInfo, expressionCreate) : expressionCreate;
            }
            // For arrays, "new int[3]" gives NewArrayBounds with the bracket contents as sizes,
            // while "new int[] { 1, 2 }" gives NewArrayInit from the braces. For "new int[3][]"
            // the second "[]" makes the type int[], found by name in its assembly, so the result
            // is an int[][] of length 3.
            var isArray = token.Value.Equals("[");
            var expressions = ParseParameters(store, parseInfo, null);
            if (isArray)
            {
                if (string.Equals(store.CurrentValue, "["))
                {
                    token = store.Next();
                    Assert(token != null && token.Value.Equals("]"), string.Format("Expected '{0}'.", "]"), store.Current);
                    type = type.Assembly.GetType(type.FullName + "[]");
                    store.Next();
                }
            }
            return string.Equals(store.CurrentValue, "{")
                ? Expression.NewArrayInit(type, MakeCompatible(exprType, ParseParameters(store, parseInfo, null)))
                : Expression.NewArrayBounds(type, expressions);
        }

        /// <summary>
        /// Accepts a type constant, and also a lambda parameter, whose static type it returns.
        /// </summary>
        private Expression ParseTypeOfOperator(TokenStore store, ParseInfo parseInfo, Expression expression, Token token)
        {
            Assert(expression == null && store.Next() != null && store.Current.Value.Equals("("),
                string.Format("Expecting a valid opening operator '{0}'.", "("), token);
            Assert((expression = ParseNextExpression(store.GetUntilOperatorClose(), null, parseInfo)) != null, "Expected an expression.", token);
            if (TryGetConstantType(expression, out _))
            {
                return expression;
            }
            if (expression is ParameterExpression lambdaParameter)
            {
                return Expression.Constant(lambdaParameter.Type);
            }
            Assert(false, "Invalid parameter for typeof(T).", store.Current);
            return null;
        }

        /// <summary>
        /// Joins the token texts inside the parentheses without resolving them, then keeps the part
        /// after the last dot or drops a generic argument list. For example nameof(a.b.c) gives "c"
        /// and nameof(List&lt;int&gt;) gives "List".
        /// </summary>
        private Expression ParseNameOfOperator(TokenStore store, ParseInfo parseInfo, Expression expression, Token token)
        {
            Assert(expression == null && store.Next() != null && store.Current.Value.Equals("("),
                string.Format("Expecting a valid opening operator '{0}'.", "("), token);
            var stringBuilder = new StringBuilder();
            var ts1 = store.GetUntilOperatorClose();
            while (ts1.Current != null)
            {
                stringBuilder.Append(ts1.Current.Value);
                ts1.Next();
            }
            var name = stringBuilder.ToString();
            var pos = name.LastIndexOf('.');
            if (pos > -1)
            {
                return Expression.Constant(name.Substring(pos + 1));
            }
            pos = name.IndexOf("<");
            if (pos > -1)
            {
                return Expression.Constant(name.Substring(0, pos));
            }
            return Expression.Constant(name);
        }

        /// <summary>
        /// Accepts value types only. Marshal.SizeOf gives the unmanaged size, so sizeof(bool)
        /// yields 4, not C#'s 1.
        /// </summary>
        private Expression ParseSizeOfOperator(TokenStore store, ParseInfo parseInfo, Expression expression, Token token)
        {
            Assert(expression == null, "Expected a null expression.", token);
            Assert(store.Next() != null && store.Current.Value.Equals("("),
                string.Format("Expecting a valid opening operator '{0}'.", "("), token);
            Assert((expression = ParseNextExpression(store.GetUntilOperatorClose(), null, parseInfo)) != null, "Expected an expression.", token);
            Assert(TryGetConstantType(expression, out var exprType) && exprType.IsValueType, "Invalid parameter for sizeof(T).", store.Current);
            return Expression.Constant(System.Runtime.InteropServices.Marshal.SizeOf(exprType));
        }

        /// <summary>
        /// types holds the receiver type first. The method first tries an exact static match on
        /// each distinct declaring type among the known extension methods of that name, then lets
        /// MethodUtils.TryResolve choose among all of them.
        /// </summary>
        private static MethodInfo TryResolveExtension(string methodName, Type[] types)
        {
            if (string.IsNullOrEmpty(methodName))
            {
                throw new ArgumentNullException(nameof(methodName));
            }
            var methods = Constants.GetExtensionMethods(methodName);
            foreach (var type in methods.Select(m => m.DeclaringType).Distinct(new DeclaringTypeComparer()))
            {
                var method = type.GetMethod(methodName, BindingFlags.Public | BindingFlags.Static, null, types, null);
                if (method != null)
                {
                    return method;
                }
            }
            return MethodUtils.TryResolve(methods.ToArray(), types);
        }

        /// <summary>
        /// For x.M&lt;T1, ...&gt;(args) the angle list is read as types (typeByValue) and the
        /// parentheses as arguments. The method is resolved with both lists, and the call is static
        /// when there is no instance expression.
        /// </summary>
        private Expression ParseGenericMemberCall(TokenStore store, ParseInfo parseInfo, Expression expression, Token token, Type type)
        {
            var genericTypes = new List<Type>();
            var exprTypes = new List<Type>();
            ParseParameters(store, parseInfo, genericTypes, true);
            Assert(store.CurrentValue.Equals("("), string.Format("Expecting a valid opening operator '{0}'.", "("), store.Current);
            var expressions = ParseParameters(store, parseInfo, exprTypes);
            var resolvedMethod = MethodUtils.TryResolve(token.Value, expression?.Type ?? type, genericTypes.ToArray(), exprTypes.ToArray());
            Assert(resolvedMethod != null, "Unable to obtain the method information.", token);
            MethodUtils.MakeCompatible(resolvedMethod.GetParameters(), expressions, GetGenericType);
            return expression != null ? Expression.Call(expression, resolvedMethod, expressions) : Expression.Call(resolvedMethod, expressions);
        }

        /// <summary>
        /// Builds a?.b as (a == null ? null : a.b), with the member's value type widened to
        /// Nullable. When a '.' follows an earlier a?.b, the earlier null test is reused so
        /// that a?.b.c short-circuits as a whole. For example, with a null, the whole chain yields
        /// null rather than reading .c.
        /// </summary>
        private Expression ParseConditionalMemberOperator(TokenStore store, ParseInfo parseInfo, Expression expression, Token token)
        {
            var test = Expression.Equal(expression, Expression.Constant(null));
            var oldExpression = IsNullPropagation(expression) ? (ConditionalExpression)expression : null;
            var prevExpression = oldExpression?.IfFalse ?? expression;
            // The member is read from the non-null branch of the earlier conditional, so a?.b.c
            // reads c from a.b and not from the conditional node.
            var memberExpression = ParseMemberOperator(store, parseInfo, prevExpression,
                new Token(token.StartPos, token.TokType, token.Op, "."));
            var ifFalse = memberExpression.Type;
            if (ifFalse.IsValueType)
            {
                ifFalse = typeof(Nullable<>).MakeGenericType(ifFalse);
                memberExpression = GetConvert().Invoke(memberExpression, ifFalse);
            }
            var ifTrue = Expression.Constant(null, ifFalse);
            // A '.' continues the earlier chain under its test, while a new "?." tests everything
            // parsed so far.
            return oldExpression != null && token.Value.Equals(".") ? Expression.Condition(oldExpression.Test, ifTrue, memberExpression, ifFalse) : Expression.Condition(test, ifTrue, memberExpression, ifFalse);
        }

        /// <summary>
        /// Reads the identifier after the dot. If "(" follows, it resolves a method: a static one
        /// on a type constant, an instance method, a dynamic "Call" on ComObject, or an extension
        /// with the receiver as first argument. Otherwise it resolves a property or field, static
        /// first for type constants. ComObject and DynamicObject members read and write through
        /// get_Item and set_Item with the name, and "&lt;" starts a generic call.
        /// </summary>
        private Expression ParseMemberOperator(TokenStore store, ParseInfo parseInfo, Expression expression, Token token)
        {
            if (token.Value.Equals("?."))
            {
                return ParseConditionalMemberOperator(store, parseInfo, expression, token);
            }
            // A '.' applied to a null-propagating result continues that chain instead of
            // accessing a member of the conditional itself.
            if (IsNullPropagation(expression))
            {
                return ParseConditionalMemberOperator(store, parseInfo, expression, token);
            }
            Assert(expression != null && (token = store.Next()) != null && token.TokType == TokenType.Identifier, "Missing identifier value.", token);
            store.Next();
            // Pushed so that a lambda written as an argument here, such as list.Where(x => x > 1),
            // can take x's type from the receiver's element type; it is popped in finally.
            _memberScope.Push(expression.Type);
            try
            {
                if (store?.CurrentValue?.Equals("(") ?? false)
                {
                    var types = new List<Type>();
                    var expressions = ParseParameters(store, parseInfo, types);
                    if (TryGetConstantType(expression, out var type))
                    {
                        var method1 = MethodUtils.TryResolve(token.Value, type, types);
                        Assert(method1 != null, "Unable to obtain the method information.", token);

                        MethodUtils.MakeCompatible(method1.GetParameters(), expressions, GetGenericType);
                        return Expression.Call(method1, expressions);
                    }
                    var method = MethodUtils.TryResolve(token.Value, expression.Type, types);
                    if (method == null)
                    {
                        if (expression.NodeType == ExpressionType.Call)
                        {
                            var methodCallExpression = (MethodCallExpression)expression;
                            // A call on a ComObject that returns object is wrapped in a new
                            // ComObject with true as its second argument, so chained calls on the
                            // result also resolve dynamically.
                            if (methodCallExpression.Type.Equals(typeof(object)) && methodCallExpression.Object.Type.Equals(typeof(ComObject)))
                            {
                                expression = Expression.New(typeof(ComObject).GetConstructor(BindingFlags.Public | BindingFlags.Instance, null, new[] { typeof(object), typeof(bool) }, null), expression, Expression.Constant(true, typeof(bool)));
                            }
                        }
                        if (expression.Type.Equals(typeof(ComObject)))
                        {
                            expressions.Insert(0, Expression.Constant(token.Value));
                            types.Insert(0, typeof(string));
                            method = MethodUtils.TryResolve("Call", expression.Type, types);
                        }
                        else
                        {
                            // Extension lookup takes the receiver as the first argument, as the
                            // static method expects it.
                            expressions.Insert(0, expression);
                            types.Insert(0, expression.Type);
                            method = TryResolveExtension(token.Value, types.ToArray());
                        }
                    }
                    Assert(method != null, "Unable to obtain the method information.", token);
                    MethodUtils.MakeCompatible(method.GetParameters(), expressions, GetGenericType);
                    // Static and extension methods get a null instance, since the receiver, if
                    // any, is already an argument.
                    return Expression.Call(method.IsStatic ? null : expression, method, expressions);
                }
                PropertyInfo property;
                FieldInfo field;
                if (TryGetConstantType(expression, out var exprType))
                {
                    if ((property = MethodUtils.TryGetProperty(exprType, token.Value, true)) != null)
                    {
                        return Expression.Property(null, property);
                    }
                    if ((field = MethodUtils.TryGetField(exprType, token.Value, true)) != null)
                    {
                        return Expression.Field(null, field);
                    }
                    // A type constant is also a System.Type object, so names that are not static
                    // members fall back to the Type object's own instance members.
                    if ((property = MethodUtils.TryGetProperty(expression.Type, token.Value, false)) != null)
                    {
                        return Expression.Property(expression, property);
                    }
                    if ((field = MethodUtils.TryGetField(expression.Type, token.Value, false)) != null)
                    {
                        return Expression.Field(expression, field);
                    }
                    if (store.CurrentValue == "<")
                    {
                        var tempExpression = ParseGenericMemberCall(store, parseInfo, null, token, exprType);
                        if (tempExpression != null)
                        {
                            return tempExpression;
                        }
                    }
                    Assert(false, "Expected an expression.", token);
                    return null;
                }
                if ((property = MethodUtils.TryGetProperty(expression.Type, token.Value, false)) != null)
                {
                    return Expression.Property(expression, property);
                }
                if ((field = MethodUtils.TryGetField(expression.Type, token.Value, false)) != null)
                {
                    return Expression.Field(expression, field);
                }
                if (expression.NodeType == ExpressionType.Call)
                {
                    var methodCallExpression = (MethodCallExpression)expression;
                    if (methodCallExpression.Type.Equals(typeof(object)) && methodCallExpression.Object.Type.Equals(typeof(ComObject)))
                    {
                        expression = Expression.New(typeof(ComObject).GetConstructor(BindingFlags.Public | BindingFlags.Instance, null, new[] { typeof(object), typeof(bool) }, null), expression, Expression.Constant(true, typeof(bool)));
                    }
                }
                if (expression.Type.Equals(typeof(ComObject)) || expression.Type.Equals(typeof(DynamicObject)))
                {
                    var types = new List<Type> { typeof(string) };
                    var parameters = new List<Expression> { Expression.Constant(token.Value) };
                    var oper = "get_Item";
                    // "x.Name = v" on a dynamic object turns the read into set_Item("Name", v);
                    // the value is bounded by the cast precedence.
                    if (store.Current != null && store.Skip("="))
                    {
                        var setExpression = ParseNextExpression(store, Operator.SystemOperators["(T)"], parseInfo);
                        types.Add(setExpression.Type);
                        parameters.Add(setExpression);
                        oper = "set_Item";
                    }
                    var resolvedMethod = MethodUtils.TryResolve(oper, expression.Type, types.ToArray());
                    Assert(resolvedMethod != null, "Unable to obtain the method information.", token);
                    MethodUtils.MakeCompatible(resolvedMethod.GetParameters(), parameters, GetGenericType);
                    return Expression.Call(expression, resolvedMethod, parameters.ToArray());
                }
                if (store.CurrentValue == "<")
                {
                    var tempExpression = ParseGenericMemberCall(store, parseInfo, expression, token, expression.Type);
                    if (tempExpression != null)
                    {
                        return tempExpression;
                    }
                }
                Assert(false, "Expected an expression.", token);
                return null;
            }
            finally
            {
                _memberScope.Pop();
            }
        }

        /// <summary>
        /// Dispatches on the token text; text with no handler is reported as an invalid operator.
        /// </summary>
        private Expression ParsePrimaryOperator(TokenStore store, ParseInfo parseInfo, Expression expression, Token token)
        {
            if (_operatorMethods.ContainsKey(token.Value))
            {
                return _operatorMethods[token.Value](store, parseInfo, expression, token);
            }
            Assert(false, string.Format("Invalid operator '{0}'.", token.Value), token);
            return null;
        }

        /// <summary>
        /// Indexes the table directly, so an OperatorType with no entry throws
        /// KeyNotFoundException.
        /// </summary>
        private Expression ParseOperator(TokenStore store, ParseInfo parseInfo, Expression expression, Token token)
        {
            return _opTypeMethods[token.Op.OpType](store, parseInfo, expression, token);
        }

        /// <summary>
        /// Builds one expression from tokens until it meets ';', a label, a statement keyword, or
        /// an operator whose precedence value is at least leftOperator's. A lower value therefore
        /// binds tighter, and an equal one stops, which makes binary operators left-associative.
        /// Literals, identifiers and operators each replace or extend the current expression.
        /// </summary>
        private Expression ParseNextExpression(TokenStore store, Operator leftOperator, ParseInfo parseInfo)
        {
            Expression expression = null;
            for (Token curr = store.Current; curr != null; curr = store.Current)
            {
                if (expression is LabelExpression)
                {
                    return expression;
                }
                if (string.Equals(curr.Value, ";"))
                {
                    return expression;
                }
                // For the right side of "a * b + c", with '*' as leftOperator, reaching '+'
                // returns b, so '*' takes b alone.
                if (leftOperator != null && curr.Op != null && curr.Op.Precedence >= leftOperator.Precedence)
                {
                    return expression;
                }
                if (curr.TokType == TokenType.Identifier)
                {
                    if (curr.Value.Equals("checked"))
                    {
                        return ParseChecked(store, parseInfo);
                    }
                    if (curr.Value.Equals("unchecked"))
                    {
                        return ParseUnchecked(store, parseInfo);
                    }
                    // A statement keyword ends the expression, so that ParseNextStatement runs its
                    // handler.
                    if (_parseMethods.ContainsKey(curr.Value))
                    {
                        return expression;
                    }
                }
                switch (curr.TokType)
                {
                    case TokenType.Text:
                    case TokenType.Char:
                    case TokenType.Int:
                    case TokenType.UInt:
                    case TokenType.Long:
                    case TokenType.ULong:
                    case TokenType.Float:
                    case TokenType.Double:
                    case TokenType.Decimal:
                    case TokenType.Bool:
                        expression = ParsePrimitiveType(expression, curr);
                        break;
                    case TokenType.Identifier:
                        expression = ParseIdentifier(store, parseInfo, expression);
                        break;
                    case TokenType.Operator:
                        expression = ParseOperator(store, parseInfo, expression, curr);
                        break;
                    default:
                        Assert(false, string.Format("Invalid operator '{0}'.", curr.Value), curr);
                        break;
                }
                // Advances only when the handler left the store on the same token; handlers that
                // read further have already moved on.
                if (store.Current == curr)
                {
                    store.Next();
                }
            }
            return expression;
        }


        /// <summary>
        /// Handles what may follow a type name. "?" makes a value type Nullable. ".Name" follows
        /// nested types, stopping at the first name that is not one so that member access can
        /// continue. When allowed, "[]" or "[,]" is appended to the full name and looked up in the
        /// type's assembly, e.g. System.Int32[,].
        /// </summary>
        private static Type ParseStaticTypeExtension(TokenStore store, Type type, bool allowArrayType)
        {
            if (store.CurrentValue == "?")
            {
                if (type.IsValueType)
                {
                    type = typeof(Nullable<>).MakeGenericType(type);
                }
                store.Next();
            }
            var next = store.PeekToken(1);
            while (store.CurrentValue == "." && next != null && next.TokType == TokenType.Identifier)
            {
                var exprType = type.GetNestedType(next.Value);
                if (exprType == null)
                {
                    break;
                }
                type = exprType;
                store.Next();
                store.Next();
                next = store.PeekToken(1);
            }
            if (allowArrayType)
            {
                while (store?.CurrentValue == "[")
                {
                    var builder = new StringBuilder("[");
                    var token = store.Next();
                    while (token != null && token.Value != "]")
                    {
                        builder.Append(token.Value);
                        token = store.Next();
                    }
                    Assert((type = type.Assembly.GetType(type.FullName + builder.Append("]"))) != null, "Unable to obtain the type information.", token);
                    Assert(token.Value == "]", string.Format("Expected '{0}'.", "]"), token);
                    store.Next();
                }
            }
            return type;
        }

        /// <summary>
        /// Reads the bracketed list at the current token and parses each item up to the comma's
        /// precedence. "ref" or "out" marks an item and records a by-ref type. With typeByValue
        /// each item must be a type constant, and the Type itself is recorded, as for generic
        /// arguments. A comma must separate items and may not end the list, so "f(a,)" fails.
        /// </summary>
        private List<Expression> ParseParameters(TokenStore store, ParseInfo parseInfo, List<Type> paramTypes, bool typeByValue = false)
        {
            var ts1 = store.GetUntilOperatorClose();
            var list = new List<Expression>();
            while (ts1.Current != null)
            {
                var refOrOut = false;
                if (ts1.CurrentValue != null && (ts1.CurrentValue.Equals("ref") || ts1.CurrentValue.Equals("out")))
                {
                    refOrOut = true;
                    ts1.Next();
                    parseInfo.InRefOrOut = true;
                }
                var exprParameter = ParseNextExpression(ts1, Operator.SystemOperators[","], parseInfo);
                parseInfo.InRefOrOut = false;
                list.Add(exprParameter);
                if (paramTypes != null)
                {
                    if (refOrOut)
                    {
                        paramTypes.Add(typeByValue ? ((Type)((ConstantExpression)exprParameter).Value).MakeByRefType() : exprParameter.Type.MakeByRefType());
                    }
                    else
                    {
                        paramTypes.Add(typeByValue ? (Type)((ConstantExpression)exprParameter).Value : exprParameter.Type);
                    }
                }
                Assert(ts1.Current == null || (ts1.CurrentValue.Equals(",") && ts1.Next() != null), "Unexpected end of the expression.", ts1.Current);
            }
            return list;
        }

        /// <summary>
        /// Reads leading "using A.B;" lines, keeping only identifier and '.' tokens, and adds each
        /// name to the static Using. The names then apply to every Parser instance afterwards.
        /// </summary>
        private static void ParseIncludes(TokenStore store)
        {
            var sb = new StringBuilder();
            while (store.Current != null)
            {
                var token = store.Current;
                if (token.TokType != TokenType.Identifier || !token.Value.Equals("using"))
                {
                    break;
                }
                token = store.Next();
                while (token != null)
                {
                    if (token.TokType == TokenType.Identifier)
                    {
                        sb.Append(token.Value);
                    }
                    else if (token.Value.Equals("."))
                    {
                        sb.Append(token.Value);
                    }
                    else if (token.Value.Equals(";"))
                    {
                        break;
                    }
                    token = store.Next();
                }
                Assert(sb.Length >= 0 && token?.Value?.Equals(";") == true, "Invalid using statement declaration.", token);
                Using.Add(sb.ToString());
                sb.Clear();
                store.Skip(";");
            }
        }

        /// <summary>
        /// Resolves a possibly dotted name, trying in turn null or this, var, default(T), a local
        /// variable, a parameter, a generic type and a type. When nothing matches, the next part
        /// after a '.' is appended and the lookup repeats, so "System.Text.StringBuilder" fails as
        /// "System" and "System.Text" and then matches. The flags limit which kinds may match.
        /// </summary>
        private Expression ParseReferredParameterOrType(TokenStore store, ParseInfo parseInfo, bool allowType, bool allowVariable, bool allowArrayType)
        {
            Expression expression = null;
            var sb = new StringBuilder();
            var token = store.Current;
            var startPos = token.StartPos;
            var lastToken = token;
            while (expression == null && token != null && token.TokType == TokenType.Identifier)
            {
                if (token.Value.Equals("null") || token.Value.Equals("this"))
                {
                    store.Next();
                    // "this" becomes a constant holding this Parser instance.
                    return Expression.Constant(token.Value.Equals("null") ? null : this);
                }
                if (allowType && token.Value.Equals("var"))
                {
                    store.Next();
                    return Expression.Constant(typeof(Var));
                }
                if (token.Value.Equals("default"))
                {
                    store.Next();
                    store.Skip("(");
                    expression = ParseNextExpression(store, Operator.SystemOperators[")"], parseInfo);
                    store.Skip(")");
                    Assert(expression is ConstantExpression, "Expecting a constant expression.", token);
                    // default(T) needs a type constant inside the parentheses and yields Default
                    // of that type.
                    return Expression.Default(((ConstantExpression)expression).Value as Type);
                }
                sb.Append(token.Value);
                if (allowVariable && (expression = parseInfo.GetReferredVariable(sb.ToString())) != null)
                {
                    store.Next();
                    // Indexing a local array is handled here with ArrayAccess, which can also be
                    // assigned to.
                    if (string.Equals(store.Current?.Value, "[") && expression.Type.IsArray)
                    {
                        var types = new List<Type>();
                        var expressions = ParseParameters(store, parseInfo, types);
                        return Expression.ArrayAccess(expression, expressions);
                    }
                    return expression;
                }
                Type tempType;
                if (allowVariable && (tempType = QueryParameterType(sb.ToString())) != null)
                {
                    expression = parseInfo.GetReferredParameter(tempType, token.Value);
                    store.Next();
                    return expression;
                }
                // "Name<" with types allowed starts a generic type. Its arguments are read as
                // types and the arity is appended, so "Dictionary<string,int>" looks up
                // "Dictionary`2" and closes it over string and int.
                if (allowType && string.Equals(store.PeekTokenValue(1), "<"))
                {
                    token = store.Next();
                    var types1 = new List<Type>();
                    var expressions2 = ParseParameters(store, parseInfo, types1, true);
                    tempType = QueryStaticType(sb.Append("`").Append(expressions2.Count).ToString())
                        ?.MakeGenericType(types1.ToArray());
                    Assert(tempType != null, "Unable to obtain the type information.", token);
                    tempType = ParseStaticTypeExtension(store, tempType, allowArrayType);
                    return Expression.Constant(tempType);
                }
                if (allowType && (tempType = QueryStaticType(sb.ToString())) != null)
                {
                    store.Next();
                    tempType = ParseStaticTypeExtension(store, tempType, allowArrayType);
                    return Expression.Constant(tempType);
                }
                if ((token = store.Next()) == null || token.Value != ".")
                {
                    break;
                }
                sb.Append(".");
                lastToken = token = store.Next();
            }
            // When a lambda header names an unknown parameter inside a member call, it takes the
            // element type of the receiver. The header's token is copied and made current again,
            // so ParseNextExpression sees a different token object, does not advance, and reads
            // the name next as the declared parameter.
            if (expression == null && parseInfo.InDeclaration && _memberScope.Count > 0)
            {
                var elementType = MethodUtils.GetEnumeratorType(_memberScope.Peek());
                if (elementType != null)
                {
                    token = store.Previous();
                    store.Current = new Token(token.StartPos, token.TokType, token.Op, token.Value);
                    expression = Expression.Constant(elementType);
                    return expression;
                }
            }
            // The message carries the joined name and the position where it started.
            Assert(expression != null, $"Unexpected token({sb.ToString()}) at position {startPos}.", lastToken);
            return expression;
        }

        #endregion

        #region Delegates

        /// <summary>
        /// Parses a lambda found inside the text. A child ParseInfo and a new inline-type scope
        /// keep its parameters separate from the outer lambda's, and the scope is popped in
        /// finally. The lambda's parameters come from the child's ReferredParameterList, and
        /// Expression.Lambda infers the delegate type.
        /// </summary>
        private Expression ParseNested(ParseInfo parseInfo, string nestedExpression)
        {
            if (parseInfo == null)
            {
                throw new ArgumentNullException(nameof(parseInfo));
            }
            if (string.IsNullOrEmpty(nestedExpression))
            {
                throw new ArgumentNullException(nameof(nestedExpression));
            }
            _inlineParameterTypes.Push(new Dictionary<string, Type>());
            try
            {
                var nestedParseInfo = new ParseInfo(parseInfo);
                var inline = ParseInternal(nestedParseInfo, nestedExpression);
                return Expression.Lambda(ParseStatementBlock(inline, nestedParseInfo, false), nestedParseInfo.ReferredParameterList.ToArray());
            }
            finally
            {
                _inlineParameterTypes.Pop();
            }
        }

        /// <summary>
        /// Same as ParseNested, but builds Expression&lt;T&gt;, so the header's parameters and the
        /// body's type must fit delegate type T, or Expression.Lambda&lt;T&gt; throws.
        /// </summary>
        private Expression ParseNestedGeneric<T>(ParseInfo parseInfo, string nestedExpression)
        {
            if (parseInfo == null)
            {
                throw new ArgumentNullException(nameof(parseInfo));
            }
            if (string.IsNullOrEmpty(nestedExpression))
            {
                throw new ArgumentNullException(nameof(nestedExpression));
            }
            _inlineParameterTypes.Push(new Dictionary<string, Type>());
            try
            {
                var nestedParseInfo = new ParseInfo(parseInfo);
                var inline = ParseInternal(nestedParseInfo, nestedExpression);
                return Expression.Lambda<T>(ParseStatementBlock(inline, nestedParseInfo, false), nestedParseInfo.ReferredParameterList.ToArray());
            }
            finally
            {
                _inlineParameterTypes.Pop();
            }
        }

        /// <summary>
        /// Tokenizes the text with Defines and returns the body tokens. When there is a header, it
        /// is parsed with InDeclaration set as declarations only, without initializers. Each
        /// declared name's type goes into the top inline-type map and is registered through
        /// GetReferredParameter, which makes it a lambda parameter. Using lines are read first only
        /// at the top level, and InDeclaration is reset in finally.
        /// </summary>
        private TokenStore ParseInternal(ParseInfo parseInfo, string expression, bool topLevel = false)
        {
            var code = TokenStore.Parse(expression, Defines, out var inline);
            parseInfo.InDeclaration = true;
            try
            {
                if (inline != null)
                {
                    parseInfo.LocalVariableStack.Push(new Dictionary<string, ParameterExpression>());
                    if (topLevel)
                    {
                        ParseIncludes(inline);
                    }
                    Assert(ParseNextExpression(inline, null, parseInfo) == null, "Incorrect parameter declaration.", (Token)null);
                    var inlineParameters = parseInfo.LocalVariableStack.Pop();
                    var parameterTypes = _inlineParameterTypes.Peek();
                    foreach (var key in inlineParameters.Keys)
                    {
                        parameterTypes.Add(key, inlineParameters[key].Type);
                        parseInfo.GetReferredParameter(inlineParameters[key].Type, key);
                    }
                }
            }
            finally
            {
                parseInfo.InDeclaration = false;
            }
            return code;
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Passed to TokenStore.Parse with every expression this instance parses.
        /// </summary>
        public HashSet<string> Defines { get; } = new HashSet<string>();
        /// <summary>
        /// Supplies parameter types by name during parsing and values by name in Run; it is checked
        /// before GlobalParameters.
        /// </summary>
        public ParameterStore Parameters { get; } = new ParameterStore();
        /// <summary>
        /// Each entry becomes a local of the outermost block, initialised from its value at parse
        /// time.
        /// </summary>
        public ParameterStore Variables { get; } = new ParameterStore();
        /// <summary>
        /// Static, so every Parser instance sees the same entries; consulted after an instance's
        /// Parameters.
        /// </summary>
        public static ParameterStore GlobalParameters { get; } = new ParameterStore();
        /// <summary>
        /// Static namespace list used by QueryStaticType; using lines in any parsed text add to it
        /// for all instances.
        /// </summary>
        public static Using Using { get; } = new Using();

        #endregion

        #region Constructors

        /// <summary>
        /// Builds the three dispatch tables, whose delegates are bound to this instance's methods.
        /// </summary>
        public Parser()
        {
            _parseMethods = GetParseMethods();
            _operatorMethods = GetOperatorMethods();
            _opTypeMethods = GetOpTypeMethods();
        }

        #endregion

        #region Compile Methods

        /// <summary>
        /// Parses and compiles on each call; nothing is cached between calls.
        /// </summary>
        public Delegate Compile(string expression)
        {
            var lambda = Parse(expression);
            return lambda.Compile();
        }

        /// <summary>
        /// T must be a delegate type that fits the parsed lambda's parameters and result.
        /// </summary>
        public T CompileAs<T>(string expression)
        {
            var lambda = ParseAs<T>(expression);
            return lambda.Compile();
        }

        #endregion

        #region DebugView Method

        public static string GetDebugView(LambdaExpression expression)
        {
            return Constants.GetDebugView(expression);
        }

        #endregion

        #region Minify Method

        /// <summary>
        /// Trims each line and joins the lines with no separator, so "a\n+ b" becomes "a+ b" and
        /// "return\nx" becomes "returnx". Null or empty input is returned unchanged.
        /// </summary>
        public static string Minify(string expression)
        {
            if (string.IsNullOrEmpty(expression))
            {
                return expression;
            }
            var sb = new StringBuilder();
            var split = expression.Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
            foreach (var item in split)
            {
                sb.Append(item.Trim());
            }
            return sb.ToString();
        }

        #endregion

        #region Parse Methods

        /// <summary>
        /// Parses the text as the body of a top-level lambda, with its header and using lines read
        /// first by ParseInternal. The inline-type scope pushed here is popped in finally. The
        /// delegate type is inferred from the parameters and the body's type.
        /// </summary>
        public LambdaExpression Parse(string expression)
        {
            _inlineParameterTypes.Push(new Dictionary<string, Type>());
            try
            {
                var parseInfo = new ParseInfo();
                var inline = ParseInternal(parseInfo, expression, true);
                return Expression.Lambda(ParseStatementBlock(inline, parseInfo, false),
                    parseInfo.ReferredParameterList.ToArray());
            }
            finally
            {
                _inlineParameterTypes.Pop();
            }
        }

        /// <summary>
        /// Like Parse, but with the delegate type given as T; Expression.Lambda&lt;T&gt; throws if
        /// the parameters or result do not fit it.
        /// </summary>
        public Expression<T> ParseAs<T>(string expression)
        {
            _inlineParameterTypes.Push(new Dictionary<string, Type>());
            try
            {
                var parseInfo = new ParseInfo();
                var inline = ParseInternal(parseInfo, expression, true);
                return Expression.Lambda<T>(ParseStatementBlock(inline, parseInfo, false),
                    parseInfo.ReferredParameterList.ToArray());
            }
            finally
            {
                _inlineParameterTypes.Pop();
            }
        }

        #endregion

        #region Run Methods

        /// <summary>
        /// Compiles the lambda on each call. Given values are passed by position. Without them,
        /// each parameter's value is taken by name from Parameters, then GlobalParameters, and a
        /// missing name throws ApplicationException. DynamicInvoke wraps exceptions thrown by the
        /// code in TargetInvocationException.
        /// </summary>
        public object Run(LambdaExpression lambda, params object[] inlineValues)
        {
            if (lambda == null)
            {
                throw new ArgumentNullException(nameof(lambda));
            }
            var processExpr = lambda.Compile();
            if (inlineValues != null && inlineValues.Length > 0)
            {
                return processExpr.DynamicInvoke(inlineValues);
            }
            var values = new List<object>();
            if (lambda.Parameters != null && lambda.Parameters.Count > 0)
            {
                foreach (var param in lambda.Parameters)
                {
                    if (Parameters.ContainsKey(param.Name))
                    {
                        values.Add(Parameters[param.Name]);
                    }
                    else if (GlobalParameters.ContainsKey(param.Name))
                    {
                        values.Add(GlobalParameters[param.Name]);
                    }
                    else
                    {
                        throw new ApplicationException(
                            $"The parameter value for '{param.Name}' is undefined.");
                    }
                }
            }
            return processExpr.DynamicInvoke(values.ToArray());
        }

        /// <summary>
        /// Parses the text itself and then binds values the same way as Run(LambdaExpression);
        /// blank text throws ArgumentNullException.
        /// </summary>
        public object Run(string expression, params object[] inlineValues)
        {
            if (string.IsNullOrWhiteSpace(expression))
            {
                throw new ArgumentNullException(nameof(expression));
            }
            var lambda = Parse(expression);
            var processExpr = lambda.Compile();
            if (inlineValues != null && inlineValues.Length > 0)
            {
                return processExpr.DynamicInvoke(inlineValues);
            }
            var values = new List<object>();
            if (lambda.Parameters != null && lambda.Parameters.Count > 0)
            {
                foreach (var param in lambda.Parameters)
                {
                    if (Parameters.ContainsKey(param.Name))
                    {
                        values.Add(Parameters[param.Name]);
                    }
                    else if (GlobalParameters.ContainsKey(param.Name))
                    {
                        values.Add(GlobalParameters[param.Name]);
                    }
                    else
                    {
                        throw new ApplicationException(
                            $"The parameter value for '{param.Name}' is undefined.");
                    }
                }
            }
            return processExpr.DynamicInvoke(values.ToArray());
        }

        /// <summary>
        /// A null result gives default(T). An exact type match is cast, and other values go through
        /// Convert.ChangeType, e.g. an int 3 requested as long gives 3L; a value without a
        /// conversion to T throws InvalidCastException.
        /// </summary>
        public T RunAs<T>(LambdaExpression lambda, params object[] inlineValues)
        {
            var value = Run(lambda, inlineValues);
            if (value == null)
            {
                return default(T);
            }
            return value.GetType().Equals(typeof(T)) ? (T)value : (T)Convert.ChangeType(value, typeof(T));
        }

        /// <summary>
        /// Same conversion rules as the LambdaExpression overload, applied to the result of
        /// Run(string).
        /// </summary>
        public T RunAs<T>(string expression, params object[] inlineValues)
        {
            var value = Run(expression, inlineValues);
            if (value == null)
            {
                return default(T);
            }
            return value.GetType().Equals(typeof(T)) ? (T)value : (T)Convert.ChangeType(value, typeof(T));
        }

        #endregion

        #region Write Methods

        /// <summary>
        /// Raised by Write with the text; when no handler is attached, Write sends the text to
        /// Trace instead.
        /// </summary>
        public event OnWrite OnWrite;

        /// <summary>
        /// Sends text.ToString() to the OnWrite handlers, or to Trace.WriteLine when there are
        /// none.
        /// </summary>
        public void Write(object text)
        {
            if (OnWrite == null)
            {
                Trace.WriteLine(text.ToString());
                return;
            }
            OnWrite?.Invoke(this, new OnWriteEventArgs(text.ToString()));
        }

        /// <summary>
        /// Formats with string.Format before sending, so a format string that does not match args
        /// throws FormatException.
        /// </summary>
        public void Write(object text, params object[] args)
        {
            if (OnWrite == null)
            {
                Trace.WriteLine(string.Format(text.ToString(), args));
                return;
            }
            OnWrite?.Invoke(this, new OnWriteEventArgs(string.Format(text.ToString(), args)));
        }

        /// <summary>
        /// Appends Environment.NewLine; null text gives just a line end.
        /// </summary>
        public void WriteLine(object text = null)
        {
            Write($"{text}{Environment.NewLine}");
        }

        /// <summary>
        /// The line end is added to the format string before formatting, so args fill the same
        /// placeholders as in Write.
        /// </summary>
        public void WriteLine(object text, params object[] args)
        {
            Write($"{text}{Environment.NewLine}", args);
        }

        #endregion
    }
}
