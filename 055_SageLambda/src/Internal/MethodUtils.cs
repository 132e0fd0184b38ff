/*
 * Works out which reflected method, field or property a call refers to from argument types alone,
 * then reshapes argument expressions so an expression tree can call the chosen method. The
 * name-based TryResolve tries an exact signature, then gathers same-named public methods and hands
 * them to the array overload. That overload, like the explicit-generic one, first widens the
 * argument types to cover params arrays and trailing optional parameters, then asks
 * IsMethodCompatible to judge each parameter, inferring generic arguments along the way.
 * MakeCompatible applies the matching rewrites to real argument expressions: params packing,
 * default values, and conversions, including between one-argument Predicate and bool-returning
 * Func delegates. Nothing is kept between calls; inferred generic types go into arrays the caller
 * supplies.
 */
using Sage.Lambda.Delegates;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;
using System.Reflection;

namespace Sage.Lambda.Internal
{
    public static class MethodUtils
    {
        /// <summary>
        /// Type.Name of a closed generic carries a backtick and its arity, so PName and FPName
        /// match any one-argument Predicate or two-argument Func by name alone, whatever the
        /// namespace. PTypeName and FPTypeName are the bare names handed to the resolver delegate
        /// in MakeCompatible.
        /// </summary>
        private const string PTypeName = "Predicate";
        private const string PName = "Predicate`1";
        private const string FPTypeName = "Func";
        private const string FPName = "Func`2";

        /// <summary>
        /// True for Nullable&lt;&gt; itself and for any closed Nullable&lt;T&gt;; a non-generic
        /// type or any other generic type gives false.
        /// </summary>
        private static bool IsNullable(Type type)
        {
            return
                type.IsGenericType &&
                (type.GetGenericTypeDefinition() == typeof(Nullable<>));
        }

        /// <summary>
        /// Both arrays must be the same length and agree position by position on being nullable.
        /// For example [int?, string] against [int?, object] passes, while [int] against [int?]
        /// fails, so a Nullable&lt;T&gt; type argument never feeds a non-nullable one or the
        /// reverse.
        /// </summary>
        private static bool CheckNullables(Type[] source, Type[] dest)
        {
            if (source.Length != dest.Length) return false;
            for (int i = 0; i < source.Length; i++)
            {
                if (IsNullable(source[i]) && !IsNullable(dest[i])) return false;
                if (!IsNullable(source[i]) && IsNullable(dest[i])) return false;
            }
            return true;
        }        

        /// <summary>
        /// Expression.Convert throws InvalidOperationException when no conversion exists between
        /// the two types; that case becomes false here instead of escaping to the caller.
        /// </summary>
        private static bool CanConvert(Type source, Type dest)
        {
            // The same conversion that MakeCompatible later applies to the argument.
            try { Expression.Convert(Expression.Default(source), dest); return true; }
            catch (InvalidOperationException) { return false; }
        }

        /// <summary>
        /// A lambda comes back unchanged. Anything else gets one fresh parameter of inputType,
        /// matching the single input of Predicate`1 and Func`2, so MakeCompatible can reuse the
        /// body and parameters under a new delegate type.
        /// </summary>
        private static LambdaExpression AsLambda(Expression expression, Type inputType)
        {
            if (expression is LambdaExpression lambda) return lambda;
            ParameterExpression p = Expression.Parameter(inputType);
            return Expression.Lambda(Expression.Invoke(expression, p), p);
        }

        /// <summary>
        /// The Func must return bool, and the Predicate's input type must accept the Func's input.
        /// For example Func&lt;string,bool&gt; against Predicate&lt;object&gt; passes because
        /// object accepts string, while Func&lt;int,int&gt; fails at the return-type test.
        /// </summary>
        private static bool IsPredicateFuncCompatible(Type func, Type predicate, Type[] genericTypes)
        {
            Type[] funcParams = func.GetGenericArguments();
            Type[] predicateParams = predicate.GetGenericArguments();
            if (!funcParams[1].Equals(typeof(bool))) return false;
            // An open type parameter is replaced by the single inferred generic type, which an
            // earlier parameter must already have recorded. With no slot, several slots or an
            // empty slot, the pair is rejected.
            if (funcParams[0].IsGenericParameter)
            {
                if (genericTypes.Length != 1 || genericTypes[0] == null) return false;
                funcParams[0] = genericTypes[0];
            }
            if (predicateParams[0].IsGenericParameter)
            {
                if (genericTypes.Length != 1 || genericTypes[0] == null) return false;
                predicateParams[0] = genericTypes[0];
            }

            var compatible = predicateParams[0].IsAssignableFrom(funcParams[0]);

            return compatible;
        }

        /// <summary>
        /// Each argument is tried as its own type and then as each interface it implements,
        /// stopping at the first candidate that fits. Inferred generic arguments are written into
        /// genericTypes by position. The result is true only when every parameter matched and every
        /// slot was filled; an empty genericTypes array needs no inference.
        /// </summary>
        private static bool IsMethodCompatible(ParameterInfo[] parameters, Type[] arguments, Type[] genericTypes)
        {
            if (parameters.Length != arguments.Length) return false;
            if (parameters.Length == 0) return true;
            List<Type> argumentInterfacesAndSelf = new List<Type>();
            bool compatible = false;
            // Slots are cleared first because the array from GetGenericArguments still holds the
            // method's own type parameters, and the final null test relies on each slot being
            // written during this call.
            for (int i = 0; i < genericTypes.Length; i++) genericTypes[i] = null;
            for (int i = 0; i < parameters.Length; i++)
            {
                ParameterInfo parameter = parameters[i];
                // Generic parameter types are reduced to their definitions, so IEnumerable<T> and
                // IEnumerable<int> both become IEnumerable<>; the actual type arguments are
                // compared further down.
                Type parameterType = parameter.ParameterType.IsGenericType ?
                    parameter.ParameterType.GetGenericTypeDefinition() :
                    parameter.ParameterType;
                Type argument = arguments[i];
                // The flag is reset for each parameter; if no candidate sets it, the check after
                // the inner loop fails the whole method.
                compatible = false;
                argumentInterfacesAndSelf.Clear();
                argumentInterfacesAndSelf.Add(argument);
                argumentInterfacesAndSelf.AddRange(argument.GetInterfaces());
                for (int j = 0; j < argumentInterfacesAndSelf.Count; j++)
                {
                    argument = argumentInterfacesAndSelf[j];

                    // predicate to func
                    // func to predicate
                    if ((argument.Name.Equals(PName) && parameterType.Name.Equals(FPName)) ||
                        (argument.Name.Equals(FPName) && parameterType.Name.Equals(PName)))
                    {
                        // Whichever side is the Predicate, the pair is passed in fixed
                        // Func-then-Predicate order, using the parameter's full open or closed
                        // type rather than its definition.
                        Type implicitType = argument.Name.Equals(PName) ? argument : parameter.ParameterType;
                        var funcType = argument.Name.Equals(FPName) ? argument : parameter.ParameterType;
                        compatible = IsPredicateFuncCompatible(funcType, implicitType, genericTypes);
                        if (compatible) break;
                        else continue;
                    }
                    // The argument is reduced the same way, so a List<int> argument becomes List<>
                    // and can reach an IEnumerable<> parameter only through its IEnumerable<int>
                    // interface.
                    Type argType = argument.IsGenericType ? argument.GetGenericTypeDefinition() : argument;

                    if (!parameterType.IsAssignableFrom(argType))
                    {
                        // Two value types count as matching when the parameter's base type accepts
                        // the argument's base type and the argument converts to the parameter, as
                        // numbers, enums and nullables do. For two enums, both bases are Enum, so
                        // any enum fits any enum parameter here; a date never fits an int.
                        if (parameterType.IsValueType && argument.IsValueType)
                        {
                            // For example a long argument fits an int parameter: both base types
                            // are ValueType, and a long-to-int conversion node can be built even
                            // though it narrows. The continue keeps scanning the remaining
                            // interfaces with the flag already set, rather than stopping.
                            if (parameterType?.BaseType?.IsAssignableFrom(argument?.BaseType) == true &&
                                (parameter.ParameterType.ContainsGenericParameters || CanConvert(argument, parameter.ParameterType)))
                            {
                                compatible = true;
                                continue;
                            }
                        }

                        // An argument typed exactly object matches any reference-type parameter
                        // whose base type is object, such as string; no generic arguments are
                        // recorded for it.
                        if (!parameterType.IsValueType && parameterType.BaseType != null &&
                                argument == typeof(object) &&
                                parameterType.BaseType.IsAssignableFrom(argument))
                        {
                            compatible = true;
                            continue;
                        }

                        // An open generic parameter such as List<T> may still match when its base
                        // type accepts the argument's base type; a closed one such as List<int>
                        // matches only a type assignable to it. Any other unassignable form moves
                        // on to the next interface.
                        if (parameter.ParameterType.ContainsGenericParameters ?
                            parameterType.BaseType == null ||
                            argument.BaseType == null ||
                            !parameterType.BaseType.IsAssignableFrom(argument.BaseType) :
                            !parameter.ParameterType.IsAssignableFrom(argument)) continue;
                    }
                    // When both sides are generic, their type arguments are recorded. For a
                    // parameter IEnumerable<T> and an argument List<int>, candidates are tried
                    // until IEnumerable<int> reduces to IEnumerable<>; T has position 0, so
                    // genericTypes[0] becomes int. A type argument that is not a type parameter
                    // uses its own index k, and an index past the array end stops recording.
                    if (parameterType.IsGenericType && argType.IsGenericType)
                    {
                        Type[] genericParameters = parameter.ParameterType.GetGenericArguments();
                        Type[] genericArguments = argument.GetGenericArguments();
                        if (genericParameters.Length != genericArguments.Length)
                            continue;
                        if (!CheckNullables(genericParameters, genericArguments))
                            continue;
                        for (int k = 0; k < genericParameters.Length; k++)
                        {
                            int index = genericParameters[k].IsGenericParameter ?
                                genericParameters[k].GenericParameterPosition : k;
                            if (index >= genericTypes.Length) break;
                            genericTypes[index] = genericArguments[k];
                        }
                    }
                    compatible = true;
                    break;
                }
                if (!compatible) return false;
            }
            // One unfilled slot fails the match even when every parameter passed, since the caller
            // closes the generic method with these slots.
            return !genericTypes.Any(t => t == null) & compatible;
        }

        /// <summary>
        /// Only a trailing array carrying ParamArrayAttribute, which C# emits for a params
        /// parameter, makes a method variadic; a plain trailing array does not.
        /// </summary>
        private static bool IsVariadic(ParameterInfo[] parameters)
        {
            if (parameters == null || parameters.Length == 0) return false;
            var lastArg = parameters[parameters.Length - 1];
            return lastArg.ParameterType.IsArray &&
                lastArg.GetCustomAttributes(typeof(ParamArrayAttribute), false).Length > 0;
        }

        /// <summary>
        /// Packs every expression from index onward into one array of elementType, converting any
        /// of another type. For params int[] at index 1, [a, x, y] becomes [a, new int[] { x, y }],
        /// and [a] becomes [a, new int[0]].
        /// </summary>
        private static void MapVariadicParams(Type elementType, int index, List<Expression> paramList)
        {
            // A single array already in the params slot is left as passed, so an explicit array is
            // not wrapped again.
            if (paramList.Count - 1 == index && paramList[index].Type.IsArray) return;
            List<Expression> variadicParams = new List<Expression>();
            for (int i = index; i < paramList.Count; i++)
                variadicParams.Add(paramList[i].Type.Equals(elementType) ? paramList[i] :
                    Expression.Convert(paramList[i], elementType));
            for (int i = paramList.Count - 1; i >= index; i--) paramList.RemoveAt(i);
            paramList.Add(Expression.NewArrayInit(elementType, variadicParams.ToArray()));
        }

        /// <summary>
        /// Returns T for a type that is, or implements, an interface named IEnumerable`1, else
        /// null. For example List&lt;string&gt; gives string and string gives char. The test uses
        /// Name only, and among several such interfaces the first one GetInterfaces returns wins.
        /// </summary>
        public static Type GetEnumeratorType(Type type)
        {
            if (type == null) throw new ArgumentNullException(nameof(type));
            if (type.Name.Equals("IEnumerable`1") && type.IsGenericType && type.GenericTypeArguments?.Count() == 1)
                return type.GenericTypeArguments[0];
            return type.GetInterfaces().Where(i =>
                i.Name.Equals("IEnumerable`1") && i.IsGenericType && i.GenericTypeArguments?.Count() == 1)
                .FirstOrDefault()?.GenericTypeArguments[0];
        }

        /// <summary>
        /// Rewrites the argument list in place to line up with parameters. Params packing comes
        /// first, so the count sees one array slot; then trailing optional defaults; then
        /// per-position conversions. ggtMethod receives a bare delegate name and its type
        /// arguments, and the type it returns is used as the delegate type for rebuilt lambdas.
        /// </summary>
        public static void MakeCompatible(ParameterInfo[] parameters, List<Expression> arguments, TypeResolver ggtMethod)
        {
            if (parameters == null) throw new ArgumentNullException(nameof(parameters));
            if (arguments == null) throw new ArgumentNullException(nameof(arguments));
            if (ggtMethod == null) throw new ArgumentNullException(nameof(ggtMethod));

            if (IsVariadic(parameters))
                MapVariadicParams(parameters[parameters.Length - 1].ParameterType.GetElementType(),
                    parameters.Length - 1, arguments);

            // handle optional and default value parameters
            if (arguments.Count < parameters.Length)
            {
                // Each missing position gets a constant of its default value, typed as the
                // parameter without ref. A missing parameter that is not optional is skipped,
                // leaving the list short, so the count check below returns without converting
                // anything.
                for (int i = arguments.Count; i < parameters.Length; i++)
                {
                    var paramType = parameters[i].ParameterType.IsByRef ?
                        parameters[i].ParameterType.GetElementType() :
                        parameters[i].ParameterType;
                    if (parameters[i].IsOptional)
                        arguments.Add(Expression.Constant(parameters[i].DefaultValue, paramType));
                }
            }

            if (parameters.Length != arguments.Count) return;
            for (int i = 0; i < parameters.Length; i++)
            {
                // By-ref parameters are compared against their element type, because argument
                // expressions carry the plain type.
                Type parameterType = parameters[i].ParameterType.IsByRef ?
                    parameters[i].ParameterType.GetElementType() : parameters[i].ParameterType;
                if (!arguments[i].Type.Equals(parameterType))
                {
                    // convert between predicate<> and func<>
                    if (arguments[i].Type.Name.Equals(FPName) && parameterType.Name.Equals(PName))
                    {
                        // The argument is rebuilt as a lambda of the delegate type returned by
                        // ggtMethod, keeping its body and parameters. Any other delegate-typed
                        // argument is first wrapped in a lambda that invokes it.
                        Type[] funcGenerics = arguments[i].Type.GetGenericArguments();
                        Type predicate = ggtMethod(PTypeName, new[] { funcGenerics[0] });
                        LambdaExpression le = AsLambda(arguments[i], funcGenerics[0]);
                        arguments[i] = Expression.Lambda(predicate, le.Body, le.Parameters);
                        continue;
                    }

                    if (arguments[i].Type.Name.Equals(PName) && parameterType.Name.Equals(FPName))
                    {
                        Type[] implicitGenerics = arguments[i].Type.GetGenericArguments();
                        Type func = ggtMethod(FPTypeName, new[] { implicitGenerics[0], typeof(bool) });
                        LambdaExpression le = AsLambda(arguments[i], implicitGenerics[0]);
                        arguments[i] = Expression.Lambda(func, le.Body, le.Parameters);
                        continue;
                    }

                    // A string parameter takes any other argument through object.ToString, so an
                    // int 5 becomes "5" when the tree runs. A null constant is converted instead,
                    // since calling ToString on it would throw. Every other mismatch becomes
                    // Expression.Convert, which throws here if no conversion exists.
                    if (parameterType.Equals(typeof(string)))
                    {
                        MethodInfo toString = typeof(object).GetMethod("ToString");
                        if (arguments[i] is ConstantExpression ce && ce.Value == null)
                        {
                            arguments[i] = Expression.Convert(arguments[i], parameterType);
                        }
                        else arguments[i] = Expression.Call(arguments[i], toString);
                    }
                    else arguments[i] = Expression.Convert(arguments[i], parameterType);
                }
            }
        }

        /// <summary>
        /// Try to resolve a public field.
        /// </summary>
        /// <param name="type">The type that holds the field.</param>
        /// <param name="fieldName">The field's name.</param>
        /// <param name="isStatic">Is field static.</param>
        /// <returns>Ref to field.</returns>
        public static FieldInfo TryGetField(Type type, string fieldName, bool isStatic)
        {
            if (type == null) throw new ArgumentNullException(nameof(type));
            if (string.IsNullOrEmpty(fieldName)) throw new ArgumentNullException(nameof(fieldName));
            // Instance and static lookups are exclusive. A plain public lookup finds inherited
            // instance fields but only declared statics, so the second lookup with
            // FlattenHierarchy adds public static fields of base classes.
            BindingFlags flags = BindingFlags.Instance;
            if (isStatic) flags = BindingFlags.Static;
            FieldInfo fieldInfo = type.GetField(fieldName, flags | BindingFlags.Public);
            if (fieldInfo != null) return fieldInfo;
            fieldInfo = type.GetField(fieldName, flags | BindingFlags.Public | BindingFlags.FlattenHierarchy);
            if (fieldInfo != null) return fieldInfo;
            // GetField on an interface does not look into the interfaces it extends, so each of
            // those is tried in turn; for a class or struct the search ends with null.
            if (type.IsInterface)
            {
                foreach (Type interfaceType in type.GetInterfaces())
                {
                    fieldInfo = interfaceType.GetField(fieldName, flags | BindingFlags.Public);
                    if (fieldInfo != null) return fieldInfo;
                }
            }
            return null;
        }

        /// <summary>
        /// Try to resolve a public property.
        /// </summary>
        /// <param name="type">The type that holds the property.</param>
        /// <param name="propertyName">The property name.</param>
        /// <param name="isStatic">Is property static.</param>
        /// <returns>Ref to property.</returns>
        public static PropertyInfo TryGetProperty(Type type, string propertyName, bool isStatic)
        {
            if (type == null) throw new ArgumentNullException(nameof(type));
            if (string.IsNullOrEmpty(propertyName)) throw new ArgumentNullException(nameof(propertyName));
            // Follows the same three-step search as TryGetField: public members of the chosen
            // kind, then public statics up the class hierarchy, then, for an interface, each
            // interface it extends.
            BindingFlags flags = BindingFlags.Instance;
            if (isStatic) flags = BindingFlags.Static;
            PropertyInfo propertyInfo = type.GetProperty(propertyName, flags | BindingFlags.Public);
            if (propertyInfo != null) return propertyInfo;
            propertyInfo = type.GetProperty(propertyName, flags | BindingFlags.Public | BindingFlags.FlattenHierarchy);
            if (propertyInfo != null) return propertyInfo;
            if (type.IsInterface)
            {
                foreach (Type interfaceType in type.GetInterfaces())
                {
                    propertyInfo = interfaceType.GetProperty(propertyName, flags | BindingFlags.Public);
                    if (propertyInfo != null) return propertyInfo;
                }
            }
            return null;
        }

        /// <summary>
        /// Each public generic method of that name with the same number of type parameters is
        /// closed over genericTypes and checked against argumentTypes. The first that fits is
        /// returned, else null; since the method is already closed, compatibility needs no
        /// inference.
        /// </summary>
        public static MethodInfo TryResolve(string methodName, Type type, Type[] genericTypes,
            Type[] argumentTypes)
        {
            if (string.IsNullOrEmpty(methodName)) throw new ArgumentNullException(nameof(methodName));
            if (type == null) throw new ArgumentNullException(nameof(type));
            if (genericTypes == null) throw new ArgumentNullException(nameof(genericTypes));
            if (argumentTypes == null) throw new ArgumentNullException(nameof(argumentTypes));

            foreach (var method in type.GetMethods().Where(m => m.Name.Equals(methodName) && m.IsGenericMethod).ToArray())
            {
                if (method.GetGenericArguments().Length == genericTypes.Length)
                {
                    // MakeGenericMethod throws ArgumentException when a type argument breaks a
                    // constraint, and that exception reaches the caller.
                    MethodInfo genericMethod = method.MakeGenericMethod(genericTypes);
                    ParameterInfo[] parameters = genericMethod.GetParameters();
                    Type[] aTypes = argumentTypes;

                    #region Variadic function
                    if (IsVariadic(parameters))
                    {
                        // Arguments are expanded unless they match the parameter count with an
                        // array already in the last position. For (string s, params int[] rest),
                        // [string, int, int] checks each int against the element type and becomes
                        // [string, int[]]; [string] becomes [string, int[]] with no element
                        // checks; [string, int[]] is left as given.
                        if ((parameters.Length <= aTypes.Length ||
                            aTypes.Length == (parameters.Length - 1)) &&
                            (parameters.Length != aTypes.Length || !aTypes[parameters.Length - 1].IsArray))
                        {
                            bool arrayElementAssignable = true;
                            Type elementType = parameters[parameters.Length - 1].ParameterType.GetElementType();
                            for (int i = parameters.Length - 1; i < aTypes.Length; i++)
                            {
                                arrayElementAssignable = elementType.IsAssignableFrom(aTypes[i].IsByRef ?
                                    aTypes[i].GetElementType() : aTypes[i]);
                                if (!arrayElementAssignable) break;
                            }
                            if (!arrayElementAssignable) continue;

                            aTypes = parameters.Select(p => p.ParameterType).ToArray();
                            for (int i = 0; i < parameters.Length - 1; i++) aTypes[i] = argumentTypes[i];
                        }
                    }
                    #endregion

                    #region Optional and default parameters
                    // Missing trailing parameters are filled with their own types only when every
                    // one is optional. For (int a, int b = 1, string c = "") the types [int]
                    // become [int, int, string], while a required gap leaves the count short and
                    // the method is skipped.
                    if (aTypes.Length < parameters.Length)
                    {
                        int viewOptional = 0;
                        for (int i = aTypes.Length; i < parameters.Length; i++)
                        {
                            if (parameters[i].IsOptional) viewOptional++;
                            else break;
                        }
                        if (aTypes.Length + viewOptional == parameters.Length)
                        {
                            aTypes = parameters.Select(p => p.ParameterType).ToArray();
                            for (int i = 0; i < argumentTypes.Length; i++) aTypes[i] = argumentTypes[i];
                        }
                    }
                    #endregion

                    // ignore generic parameters: they make calculations much harder
                    if (aTypes.Length == parameters.Length &&
                        IsMethodCompatible(parameters, aTypes, new Type[0]))
                        return genericMethod;
                }
            }
            return null;
        }

        /// <summary>
        /// Tries each candidate in order, after the same params and optional widening as above, and
        /// returns the first that fits. For an open generic method, IsMethodCompatible fills the
        /// GetGenericArguments array, which then closes it, so Sum&lt;T&gt;(IEnumerable&lt;T&gt;)
        /// with [List&lt;int&gt;] comes back as Sum&lt;int&gt;. A non-generic method has an empty
        /// array and is returned as is.
        /// </summary>
        public static MethodInfo TryResolve(MethodInfo[] methods, Type[] argumentTypes)
        {
            if (methods == null) throw new ArgumentNullException(nameof(methods));
            if (argumentTypes == null) throw new ArgumentNullException(nameof(argumentTypes));
            foreach (MethodInfo method in methods)
            {
                ParameterInfo[] parameters = method.GetParameters();
                Type[] aTypes = argumentTypes;

                #region Variadic function
                if (IsVariadic(parameters))
                {
                    if (parameters.Length <= aTypes.Length ||
                        aTypes.Length == (parameters.Length - 1))
                    {
                        if (parameters.Length != aTypes.Length ||
                            !aTypes[parameters.Length - 1].IsArray)
                        {
                            bool arrayElementAssignable = true;
                            Type elementType = parameters[parameters.Length - 1].ParameterType.GetElementType();
                            for (int i = parameters.Length - 1; i < aTypes.Length; i++)
                            {
                                arrayElementAssignable = elementType.IsAssignableFrom(aTypes[i].IsByRef ?
                                    aTypes[i].GetElementType() : aTypes[i]);
                                if (!arrayElementAssignable) break;
                            }
                            if (!arrayElementAssignable) continue;

                            aTypes = parameters.Select(p => p.ParameterType).ToArray();
                            for (int i = 0; i < parameters.Length - 1; i++) aTypes[i] = argumentTypes[i];
                        }
                    }
                }
                #endregion

                #region Optional and default parameters
                if (aTypes.Length < parameters.Length)
                {
                    int viewOptional = 0;
                    for (int i = aTypes.Length; i < parameters.Length; i++)
                    {
                        if (parameters[i].IsOptional) viewOptional++;
                        else break;
                    }
                    if (aTypes.Length + viewOptional == parameters.Length)
                    {
                        aTypes = parameters.Select(p => p.ParameterType).ToArray();
                        for (int i = 0; i < argumentTypes.Length; i++) aTypes[i] = argumentTypes[i];
                    }
                }
                #endregion

                if (aTypes.Length == parameters.Length)
                {
                    Type[] genericTypes = method.GetGenericArguments();
                    if (IsMethodCompatible(parameters, aTypes, genericTypes))
                        return method.IsGenericMethod ? method.MakeGenericMethod(genericTypes) : method;
                }
            }
            return null;
        }

        public static MethodInfo TryResolve(string methodName, Type type, IEnumerable<Type> argumentTypes)
        {
            if (string.IsNullOrEmpty(methodName)) throw new ArgumentNullException(nameof(methodName));
            if (type == null) throw new ArgumentNullException(nameof(type));
            if (argumentTypes == null) throw new ArgumentNullException(nameof(argumentTypes));
            Type[] aTypes = argumentTypes.ToArray();

            // Any exception from the exact-signature lookup, such as an ambiguous match, is
            // swallowed so the looser search below still runs.
            try
            {
                MethodInfo exactMatch = type.GetMethod(methodName, aTypes);
                if (exactMatch != null) return exactMatch;
            }
            catch { }
            // Interfaces are searched only when the type itself has no public method of that name,
            // and the first interface offering any supplies all candidates. This reaches methods
            // an interface inherits from the interfaces it extends, which its own GetMethods does
            // not list; with no candidates at all the result is null.
            MethodInfo[] methods = type.GetMethods().Where(m => m.Name.Equals(methodName)).ToArray();
            if (methods.Length == 0)
            {
                foreach (Type interfaceType in type.GetInterfaces())
                {
                    methods = interfaceType.GetMethods().Where(m => m.Name.Equals(methodName)).ToArray();
                    if (methods.Length != 0) break;
                }
            }
            return TryResolve(methods, aTypes);
        }
    }
}
