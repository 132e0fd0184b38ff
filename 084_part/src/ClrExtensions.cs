using System;
using System.Collections.Generic; 
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

/// <summary>A clr extensions.</summary>

public sealed class ClrExtensions
{
    /// <summary>
    /// Checks if a specific MethodInfo is a valid match for the given parameters and the arguments we have.
    /// </summary>
    /// <param name="parameters">The parameters of the method we are testing.</param>
    /// <param name="arguments">The arguments of the method we need to call.</param>
    /// <param name="genericTypes">The types used for the generic definition, or none.</param>
    /// <returns>True if valid, false otherwise.</returns>

    [return: MarshalAs(UnmanagedType.U1)]
    private static bool
    IsMethodCompatible(
        ParameterInfo[] parameters,
        object[] arguments,
        ref Type[] genericTypes
        )
    {
        // Infers each method type parameter from the runtime types of the arguments. The method
        // fits only when every parameter is satisfied and every generic slot is filled.
        List<Type> types = new List<Type>();
        for (int index = 0; index < genericTypes.Length; index++)
            genericTypes[index] = null;
        for (int index = 0; index < parameters.Length; index++)
        {
            ParameterInfo methodParameter = parameters[index];
            Type type = methodParameter.ParameterType.IsGenericType ?
                methodParameter.ParameterType.GetGenericTypeDefinition() :
                methodParameter.ParameterType;
            // Throws if an argument is null, since GetType needs an instance.
            Type argumentType = arguments[index].GetType();
            types.Clear();
            types.Add(argumentType);
            // Tests the concrete type first, then each interface it implements, so an argument
            // like List<int> can match an IEnumerable<T> parameter.
            types.AddRange(argumentType.GetInterfaces());
            bool passed = false;
            for (int typeIndex = 0; typeIndex < types.Count; typeIndex++)
            {
                argumentType = types[typeIndex];
                Type typeTest = argumentType.IsGenericType ?
                    argumentType.GetGenericTypeDefinition() : argumentType;
                // Compares open generic definitions, so the type arguments are checked separately
                // below.
                if (type.IsGenericParameter)
                {
                    genericTypes[type.GenericParameterPosition] = argumentType;
                    passed = true;
                    break;
                }
                if (!type.IsAssignableFrom(typeTest))
                    continue;
                if (type.IsGenericType && argumentType.IsGenericType)
                {
                    Type[] genericArguments =
                        methodParameter.ParameterType.GetGenericArguments();
                    Type[] queryArguments =
                        argumentType.GetGenericArguments();
                    if (genericArguments.Length != queryArguments.Length)
                        continue; // wrong generic arguments count?
                    bool fits = true;
                    for (int argumentIndex = 0;
                         argumentIndex < genericArguments.Length;
                         argumentIndex++)
                    {
                        // A method type parameter goes into its declared slot. A concrete generic
                        // argument must equal the argument's own, unless the closed parameter type
                        // accepts the argument as it is (IEnumerable<object> takes List<string>).
                        if (!genericArguments[argumentIndex].IsGenericParameter)
                        {
                            if (!genericArguments[argumentIndex].ContainsGenericParameters &&
                                genericArguments[argumentIndex] != queryArguments[argumentIndex] &&
                                !methodParameter.ParameterType.IsAssignableFrom(argumentType))
                            {
                                fits = false;
                                break;
                            }
                            continue;
                        }
                        int genericPosition = genericArguments[argumentIndex].IsGenericParameter ?
                            genericArguments[argumentIndex].GenericParameterPosition : argumentIndex;
                        if (genericPosition >= genericTypes.Length)
                            break; /* bad generic argument position? */
                        genericTypes[genericPosition] =
                            queryArguments[argumentIndex];
                    }
                    if (!fits)
                        continue;
                }
                passed = true;
                break;
            }
            if (!passed)
                return false;
        }
        for (int index = 0; index < genericTypes.Length; index++)
        {
            if (genericTypes[index] == null)
                return false;
        }
        // Methods with no parameters are never reported as compatible.
        return parameters.Length > 0;
    }

    /// <summary> Loads this instance.</summary>

    private static void 
    Load()
    {
        List<Type> typesList = new List<Type>();
        foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
        {
            try
            {
                // Assemblies that fail partly still contribute the types that did load.
                typesList.AddRange(assembly.GetTypes());
            }
            catch (ReflectionTypeLoadException rtle)
            {
                foreach (Type type in rtle.Types)
                {
                    if (type != null)
                        typesList.Add(type);
                }
            }
        }
        foreach (Type type in typesList)
        {
            // Extension methods are declared in static classes, which are sealed and non-generic,
            // so other types are skipped.
            if (!type.IsSealed || type.IsGenericType)
                continue;
            foreach (MethodInfo method in type.GetMethods(
                         BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic))
            {
                if (method.IsDefined(typeof(ExtensionAttribute), false))
                    m_Methods.Add(method);
            }
        }
    }

    /// <summary> Gets an extension method.</summary>
    /// <param name="methodName"> Name of the method.</param>
    /// <param name="arguments">  The arguments.</param>
    /// <returns> The extension method.</returns>

    public static MethodInfo 
    GetExtensionMethod(
        string methodName, 
        object[] arguments
    )
    {
        Type[] genericTypes = null;

        // The cache loads lazily and only once. Assemblies loaded later are not seen until Clear
        // empties it.
        if (m_Methods.Count == 0)
            Load();
        foreach (MethodInfo method in m_Methods)
        {
            if (!method.Name.Equals(
                    methodName, StringComparison.OrdinalIgnoreCase))
            {
                continue;
            }
            ParameterInfo[] parameters = method.GetParameters();
            // Arguments must match the parameter count exactly, with the extended object counted
            // as the first argument.
            if (parameters.Length != arguments.Length)
                continue;
            genericTypes = method.GetGenericArguments();
            if (IsMethodCompatible(parameters, arguments, ref genericTypes))
            {
                return method.IsGenericMethod ?
                    method.MakeGenericMethod(genericTypes) : method;
            }
        }
        return null; /* NOTE: Not found -OR- no valid overloads. */
    }

    /// <summary>Gets the generic extension method.</summary>
    /// <param name="methodName">Name of the method.</param>
    /// <param name="types">The types.</param>
    /// <param name="arguments">The arguments.</param>
    /// <returns>The generic extension method.</returns>

    public static MethodInfo
    GetGenericExtensionMethod(
        string methodName,
        Type[] types,
        object[] arguments
        )
    {
        if (m_Methods.Count == 0)
            Load();
        foreach (MethodInfo method in m_Methods)
        {
            if (method.Name.Equals(methodName,
                    StringComparison.OrdinalIgnoreCase) &&
                method.GetParameters().Length == arguments.Length &&
                method.GetGenericArguments().Length == types.Length)
            {
                // The first method that matches by name and count is returned, without checking
                // argument types. MakeGenericMethod throws if types do not fit the constraints.
                return method.MakeGenericMethod(types);
            }
        }
        return null; /* NOTE: Not found. */
    }

    /// <summary> Clears this instance.</summary>

    public static void 
    Clear()
    {
        m_Methods.Clear();
    }

    /// <summary>Gets a value.</summary>
    /// <typeparam name="T">Generic type parameter.</typeparam>
    /// <param name="obj">The object.</param>
    /// <returns>The value.</returns>

    public static T
    As<T>(
        object obj
        )
    {
        // Throws InvalidCastException on a mismatch. A null object becomes default only when T is
        // a reference or nullable type.
        return (T)obj;
    }

    private static List<MethodInfo> m_Methods = new List<MethodInfo>();
}
