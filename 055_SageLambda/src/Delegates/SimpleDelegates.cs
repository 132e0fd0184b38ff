using System;
using System.Collections.Generic;
using System.Linq.Expressions;
using System.Reflection;

namespace Sage.Lambda.Delegates
{
    /// <summary>
    /// Creates a binary expression from two operands.
    /// </summary>
    public delegate Expression BinaryExpressionFactory(Expression exp1, Expression exp2);

    /// <summary>
    /// LiftToNull and mi are passed through to the factory, so mi may name a user-defined operator
    /// method.
    /// </summary>
    public delegate Expression LiftableBinaryMethodFactory(Expression exp1, Expression exp2, bool LiftToNull, MethodInfo mi);
    /// <summary>
    /// Like LiftableBinaryMethodFactory, without the lift-to-null flag.
    /// </summary>
    public delegate Expression BinaryMethodFactory(Expression exp1, Expression exp2, MethodInfo mi);

    /// <summary>
    /// Creates a unary expression from an operand and an implementing method.
    /// </summary>
    public delegate Expression UnaryMethodFactory(Expression exp, MethodInfo mi);

    /// <summary>
    /// Resolves a type by name.
    /// </summary>
    public delegate Type TypeResolver(string name, ICollection<Type> types);
}
