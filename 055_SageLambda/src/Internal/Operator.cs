using System;
using System.Collections.Generic;
using System.Linq.Expressions;
using Sage.Lambda.Delegates;
using Sage.Lambda.Enumerations;

namespace Sage.Lambda.Internal
{
    /// <summary>
    /// One operator of the script language: how it combines operands (OpType), how tightly it
    /// binds (Precedence, lower binds tighter), the expression factory that builds it (ExpCall),
    /// the CLR operator method name looked up on the operand types (OverloadName) and the
    /// operand types it requires.
    /// </summary>
    public class Operator
    {
        // Precedence ranks, tightest first, as in C#.
        private const int Primary = 1, Unary = 2, Multiplicative = 3, Additive = 4, Shift = 5, Relational = 6, Equality = 7,
            BitAnd = 8, BitXor = 9, BitOr = 10, LogicalAnd = 11, LogicalOr = 12, Coalesce = 13, Conditional = 14, Colon = 15,
            Assignment = 16, Comma = 17, Close = 18, End = 19;

        private static readonly BinaryMethodFactory Add = Expression.Add;
        private static readonly BinaryMethodFactory Subtract = Expression.Subtract;
        private static readonly BinaryMethodFactory Multiply = Expression.Multiply;
        private static readonly BinaryMethodFactory AddAssign = Expression.AddAssign;
        private static readonly BinaryMethodFactory SubtractAssign = Expression.SubtractAssign;
        private static readonly BinaryMethodFactory MultiplyAssign = Expression.MultiplyAssign;

        public Operator(OperatorType opType, int precedence, Delegate expCall = null, string overloadName = null,
            RequiredOperandType requiredOpType = RequiredOperandType.None, Type required1stType = null, Type required2ndType = null)
        {
            OpType = opType;
            Precedence = precedence;
            ExpCall = expCall;
            OverloadName = overloadName;
            RequiredOpType = requiredOpType;
            Required1stType = required1stType;
            Required2ndType = required2ndType;
        }

        public OperatorType OpType { get; }

        public int Precedence { get; }

        /// <summary>
        /// A BinaryExpressionFactory, BinaryMethodFactory, LiftableBinaryMethodFactory or
        /// UnaryMethodFactory, or null for operators the parser builds itself.
        /// </summary>
        public Delegate ExpCall { get; }

        public string OverloadName { get; }

        public RequiredOperandType RequiredOpType { get; }

        public Type Required1stType { get; }

        public Type Required2ndType { get; }

        private static Operator Bin(int precedence, BinaryMethodFactory call, string overloadName, Type required = null) =>
            new Operator(OperatorType.Binary, precedence, call, overloadName, required == null ? RequiredOperandType.Same : RequiredOperandType.None, required, required);

        private static Operator Cmp(int precedence, LiftableBinaryMethodFactory call, string overloadName) =>
            new Operator(OperatorType.Binary, precedence, call, overloadName, RequiredOperandType.Same);

        private static Operator Asg(BinaryMethodFactory call, string overloadName, Type required2nd = null) =>
            new Operator(OperatorType.Assign, Assignment, call, overloadName, required2nd == null ? RequiredOperandType.Same : RequiredOperandType.None, null, required2nd);

        private static Operator Un(OperatorType opType, int precedence, UnaryMethodFactory call, string overloadName) =>
            new Operator(opType, precedence, call, overloadName);

        /// <summary>
        /// The operators by their text. A trailing "U" marks the prefix (unary) form of a text that
        /// also has a binary or postfix form; "(T)" is the cast, used only for its precedence.
        /// </summary>
        public static Dictionary<string, Operator> SystemOperators { get; } = new Dictionary<string, Operator>
        {
            { ".", new Operator(OperatorType.Primary, Primary) },
            { "?.", new Operator(OperatorType.Primary, Primary) },
            { "new", new Operator(OperatorType.Primary, Primary) },
            { "typeof", new Operator(OperatorType.Primary, Primary) },
            { "nameof", new Operator(OperatorType.Primary, Primary) },
            { "sizeof", new Operator(OperatorType.Primary, Primary) },
            { "(", new Operator(OperatorType.Open, Primary) },
            { "[", new Operator(OperatorType.Open, Primary, null, "get_Item") },
            { "{", new Operator(OperatorType.Open, Primary) },
            { ")", new Operator(OperatorType.Close, Close) },
            { "]", new Operator(OperatorType.Close, Close) },
            { "}", new Operator(OperatorType.Close, Close) },
            { "++", Un(OperatorType.PostUnary, Primary, Expression.PostIncrementAssign, "op_Increment") },
            { "--", Un(OperatorType.PostUnary, Primary, Expression.PostDecrementAssign, "op_Decrement") },
            { "++U", Un(OperatorType.PrefixUnary, Unary, Expression.PreIncrementAssign, "op_Increment") },
            { "--U", Un(OperatorType.PrefixUnary, Unary, Expression.PreDecrementAssign, "op_Decrement") },
            { "+U", Un(OperatorType.PrefixUnary, Unary, Expression.UnaryPlus, "op_UnaryPlus") },
            { "-U", Un(OperatorType.PrefixUnary, Unary, Expression.Negate, "op_UnaryNegation") },
            { "!", Un(OperatorType.PrefixUnary, Unary, Expression.Not, "op_LogicalNot") },
            { "~", Un(OperatorType.PrefixUnary, Unary, Expression.OnesComplement, "op_OnesComplement") },
            { "(T)", new Operator(OperatorType.PrefixUnary, Unary) },
            { "*", Bin(Multiplicative, Multiply, "op_Multiply") },
            { "/", Bin(Multiplicative, Expression.Divide, "op_Division") },
            { "%", Bin(Multiplicative, Expression.Modulo, "op_Modulus") },
            { "+", Bin(Additive, Add, "op_Addition") },
            { "-", Bin(Additive, Subtract, "op_Subtraction") },
            { "<<", Bin(Shift, Expression.LeftShift, "op_LeftShift", typeof(int)) },
            { ">>", Bin(Shift, Expression.RightShift, "op_RightShift", typeof(int)) },
            { "<", Cmp(Relational, Expression.LessThan, "op_LessThan") },
            { ">", Cmp(Relational, Expression.GreaterThan, "op_GreaterThan") },
            { "<=", Cmp(Relational, Expression.LessThanOrEqual, "op_LessThanOrEqual") },
            { ">=", Cmp(Relational, Expression.GreaterThanOrEqual, "op_GreaterThanOrEqual") },
            { "is", new Operator(OperatorType.Binary, Relational) },
            { "as", new Operator(OperatorType.Binary, Relational) },
            { "==", Cmp(Equality, Expression.Equal, "op_Equality") },
            { "!=", Cmp(Equality, Expression.NotEqual, "op_Inequality") },
            { "&", Bin(BitAnd, Expression.And, "op_BitwiseAnd") },
            { "^", Bin(BitXor, Expression.ExclusiveOr, "op_ExclusiveOr") },
            { "|", Bin(BitOr, Expression.Or, "op_BitwiseOr") },
            { "&&", Bin(LogicalAnd, Expression.AndAlso, null, typeof(bool)) },
            { "||", Bin(LogicalOr, Expression.OrElse, null, typeof(bool)) },
            { "??", new Operator(OperatorType.Binary, Coalesce, (BinaryExpressionFactory)Expression.Coalesce) },
            { "?", new Operator(OperatorType.Conditional, Conditional) },
            { ":", new Operator(OperatorType.Unknown, Colon) },
            { "=", new Operator(OperatorType.Assign, Assignment, (BinaryExpressionFactory)Expression.Assign, null, RequiredOperandType.Same) },
            // string.Concat serves "+=" on strings; numeric types have no Concat and fall back
            // to the built-in addition.
            { "+=", Asg(AddAssign, "Concat") },
            { "-=", Asg(SubtractAssign, "op_Subtraction") },
            { "*=", Asg(MultiplyAssign, "op_Multiply") },
            { "/=", Asg(Expression.DivideAssign, "op_Division") },
            { "%=", Asg(Expression.ModuloAssign, "op_Modulus") },
            { "&=", Asg(Expression.AndAssign, "op_BitwiseAnd") },
            { "|=", Asg(Expression.OrAssign, "op_BitwiseOr") },
            { "^=", Asg(Expression.ExclusiveOrAssign, "op_ExclusiveOr") },
            { "<<=", Asg(Expression.LeftShiftAssign, "op_LeftShift", typeof(int)) },
            { ">>=", Asg(Expression.RightShiftAssign, "op_RightShift", typeof(int)) },
            { "=>", new Operator(OperatorType.Unknown, Assignment) },
            { ",", new Operator(OperatorType.Unknown, Comma) },
            { ";", new Operator(OperatorType.Unknown, End) },
            { "return", new Operator(OperatorType.Return, End) }
        };

        /// <summary>
        /// The overflow-checked counterpart of each arithmetic factory, used inside checked.
        /// </summary>
        public static Dictionary<BinaryMethodFactory, BinaryMethodFactory> CheckedOperators { get; } = new Dictionary<BinaryMethodFactory, BinaryMethodFactory>
        {
            { Add, Expression.AddChecked },
            { Subtract, Expression.SubtractChecked },
            { Multiply, Expression.MultiplyChecked },
            { AddAssign, Expression.AddAssignChecked },
            { SubtractAssign, Expression.SubtractAssignChecked },
            { MultiplyAssign, Expression.MultiplyAssignChecked }
        };
    }
}
