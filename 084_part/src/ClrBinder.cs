using System;
using System.Globalization;
using System.Reflection;

/// <summary>A custom reflection binder.</summary>
/// <seealso cref="T:System.Reflection.Binder" />
public sealed partial class ClrBinder : Binder
{

    /// <summary>Map arguments.</summary>
    /// <param name="parameters">The method parameters.</param>
    /// <param name="args">[in,out] The arguments.</param>

    private void 
    MapArgs(
        ParameterInfo[] parameters,
        ref object[] args,
        int count
    )
    {
        // Walks the first count arguments only. Each argument is left as it is, or replaced by a
        // converted value; the first rule that applies wins.
        if (count == 0)
            return;
        for (int index = 0; index < count; index++)
        {
            ParameterInfo parameter = parameters[index];
            object arg = args[index];
            // Null arguments pass through untouched, because there is no runtime type to convert
            // from.
            if (arg == null)
                continue;
            Type actualType = arg.GetType();
            Type formalType = parameter.ParameterType;
            if (formalType.Equals(actualType))
                continue;
            if (formalType.IsAssignableFrom(actualType))
                continue;
            if (actualType.IsByRef && !formalType.IsByRef &&
                actualType.Equals(formalType.MakeByRefType()))
            {
                continue;
            }
            if (!actualType.IsByRef && formalType.IsByRef &&
                formalType.Equals(actualType.MakeByRefType()))
            {
                continue;
            }
            // Enum parameters accept a name string or an int; the int is turned into text before
            // parsing.
            if (formalType.IsEnum && (actualType.Equals(typeof(string)) ||
                    actualType.Equals(typeof(int))))
            {
                args[index] = HostBridge.EnumParse(formalType, arg.ToString());
                continue;
            }
            // A single value given for an array parameter is wrapped in a one-element array; for
            // example, 5 for int[] becomes { 5 }.
            if (formalType.IsArray && !actualType.IsArray &&
                !actualType.Equals(typeof(Missing)))
            {
                Array array = Array.CreateInstance(
                    formalType.GetElementType(), 1);
                array.SetValue(arg, 0);
                args[index] = array;
                continue;
            }
            // Missing becomes the parameter's default if it is optional, and null otherwise.
            if (actualType.Equals(typeof(Missing)))
            {
                object value = parameter.IsOptional ?
                    parameter.DefaultValue : null;
                args[index] = value;
                continue;
            }
            //
            // NOTE: Finally, try to convert between the actual and
            //       the formal types using the built-in support from
            //       the framework class library.  If this fails, the
            //       caller will get an exception.
            //
            args[index] = Convert.ChangeType(arg, formalType);
        }
    }

    /// <summary>Map arguments direct.</summary>
    /// <param name="parameters">The method parameters.</param>
    /// <param name="args">[in,out] The arguments.</param>

    private void
    MapArgsDirect(
        ParameterInfo[] parameters,
        ref object[] args
    )
    {
        MapArgs(parameters, ref args, args.Length);
    }

    /// <summary>Map optional arguments.</summary>
    /// <param name="parameters">The method parameters.</param>
    /// <param name="args">[in,out] The arguments.</param>

    private void
    MapArgsOptional(
        ParameterInfo[] parameters,
        ref object[] args
    )
    {
        // Maps the supplied arguments first, then grows the array to the full parameter count. For
        // example, 2 arguments for 4 parameters fills slots 2 and 3.
        MapArgs(parameters, ref args, args.Length);
        int start = args.Length;
        Array.Resize<object>(ref args, parameters.Length);
        for (int index = start; index < parameters.Length; index++)
        {
            if (parameters[index].IsOptional)
            {
                args[index] = parameters[index].DefaultValue;
            }
            else if (parameters[index].GetCustomAttributes(
                         typeof(ParamArrayAttribute), false).Length > 0)
            {
                // A trailing params parameter with no arguments gets an empty array of its element
                // type.
                args[index] = Array.CreateInstance(
                    parameters[index].ParameterType.GetElementType(), 0);
            }
            else
            {
                args[index] = null;
            }
        }
    }

    /// <summary>Map parameter array arguments.</summary>
    /// <param name="parameters">The method parameters.</param>
    /// <param name="args">[in,out] The arguments.</param>

    private void
    MapArgsParamArray(
        ParameterInfo[] parameters,
        ref object[] args
    )
    {
        // All arguments before the params parameter are mapped one by one; the rest are packed
        // into one array. For example, 5 arguments for 3 parameters gives last = 2 and an array of
        // 3 elements.
        int last = parameters.Length - 1;
        MapArgs(parameters, ref args, last);
        Array elements = Array.CreateInstance(
            parameters[last].ParameterType.GetElementType(),
            args.Length - last
        );
        for (int index = last; index < args.Length; index++)
            elements.SetValue(args[index], index - last);
        Array.Resize<object>(ref args, parameters.Length);
        args[last] = elements;
    }

    /// <summary>Select the best match.</summary>
    /// <param name="match">The match.</param>
    /// <param name="args">The arguments.</param>
    /// <returns>An int.</returns>

    private int
    SelectBestMatch(
        MethodBase[] match,
        object[] args
    )
    {
        // A lower total conversion score is better. Ties keep the earlier candidate, and -1 means
        // no candidate fits.
        int weight = int.MaxValue, bestIndex = -1;
        if (match == null)
            return -1;
        for (int methodIndex = 0; methodIndex < match.Length;
             methodIndex++)
        {
            // Open generic methods are never chosen, because they cannot be invoked without type
            // arguments.
            if (match[methodIndex].IsGenericMethodDefinition)
                continue;
            ParameterInfo[] parameters =
                match[methodIndex].GetParameters();
            int count = parameters.Length;
            // Extra arguments are allowed only when the last parameter is a params array.
            if (args.Length > count)
            {
                ParameterInfo lastParameter = count == 0 ?
                    null : parameters[count - 1];
                if (lastParameter == null ||
                    !lastParameter.ParameterType.IsArray ||
                    lastParameter.GetCustomAttributes(
                        typeof(ParamArrayAttribute), false).Length == 0)
                {
                    continue; /* impossible match, too many arguments */
                }
            }
            int argumentCount = args.Length;
            if (argumentCount < parameters.Length)
            {
                //
                // NOTE: Count how many parameters from the method are
                //       optional.
                //
                int optionalCount = 0;
                for (int parameterIndex = argumentCount;
                     parameterIndex < parameters.Length; parameterIndex++)
                {
                    // Counting stops at the first required parameter, so optional parameters count
                    // only when they form an unbroken tail after the supplied arguments.
                    if (!parameters[parameterIndex].IsOptional && parameters[parameterIndex].GetCustomAttributes(
                            typeof(ParamArrayAttribute), false).Length == 0)
                    {
                        break;
                    }
                    optionalCount++;
                }
                argumentCount = args.Length;
                if ((argumentCount + optionalCount) < parameters.Length)
                    continue; /* impossible match, too few arguments */
            }
            int argumentScore = 0, argumentMatches = 0;
            for (int argumentIndex = 0; argumentIndex < argumentCount; argumentIndex++)
            {
                int parameterIndex = argumentIndex;
                // Arguments beyond the parameter list are scored against the last parameter, which
                // is the params array here.
                ParameterInfo parameter =
                    parameters[parameterIndex >=
                               parameters.Length ? parameters.Length -
                    1 : parameterIndex];
                int score = CheckConvert(
                    args[argumentIndex], parameter.ParameterType,
                    parameter.IsOptional);
                // A score of 4 rejects the candidate. Every argument must score below 4 for the
                // candidate to qualify.
                if (score == 4)
                    break; /* cannot convert */
                argumentScore += score;
                argumentMatches++;
            }
            if (argumentMatches < args.Length)
                continue; /* impossible match, wrong arguments */
            if (argumentScore < weight)
            {
                //
                // NOTE: Found a better match.
                //
                weight = argumentScore;
                bestIndex = methodIndex;
            }
        }
        return bestIndex;
    }

    /// <summary>Creates a new ClrBinder.</summary>

    public
    ClrBinder()
    {
    }

    /// <summary>Gets the instance.</summary>
    /// <value>The instance.</value>

    public static ClrBinder Instance
    {
        get { return m_Instance; }
    }

    /// <summary>Binds to the best matching method and maps the arguments.</summary>
    /// <param name="match">The candidate methods.</param>
    /// <param name="args">[in,out] The arguments.</param>
    /// <returns>The selected method, or null.</returns>

    public MethodBase
    BindTo(
        MethodBase[] match,
        ref object[] args
    )
    {
        if (match == null || match.Length == 0)
            return null;
        // A single candidate is taken without scoring, so its arguments are mapped even if they
        // would not have passed SelectBestMatch.
        int index = (match.Length == 1) ? 0 : SelectBestMatch(match, args);
        if (index < 0)
            return null;
        ParameterInfo[] parameters = match[index].GetParameters();
        // The mapping strategy follows from comparing counts: equal counts use direct mapping,
        // extra arguments go to the params array, and missing ones are filled with defaults.
        if (args.Length == parameters.Length)
        {
            if (args.Length > 0)
                MapArgsDirect(parameters, ref args);
        }
        else if (args.Length > parameters.Length)
        {
            MapArgsParamArray(parameters, ref args);
        }
        else
        {
            MapArgsOptional(parameters, ref args);
        }
        return match[index];
    }

    /// <summary>Binds to.</summary>
    /// <param name="match">The match.</param>
    /// <param name="args">[in,out] The arguments.</param>
    /// <returns>A MethodBase.</returns>

    public sealed override MethodBase 
    BindToMethod(
        BindingFlags bindingAttr,
        MethodBase[] match,
        ref object[] args,
        ParameterModifier[] modifiers,
        CultureInfo culture,
        string[] names,
        out object state
    )
    {
        state = null;
        // Modifiers, culture and named arguments are ignored. State stays null because
        // ReorderArgumentArray does nothing.
        return BindTo(match, ref args);
    }

    /// <summary>Select method.</summary>
    /// <param name="bindingAttr">A bitmask comprised of one or more
    /// 						  BindingFlags that specify how the search is conducted.</param>
    /// <param name="match">The match.</param>
    /// <param name="types">Array of types.</param>
    /// <param name="modifiers">The modifiers.</param>
    /// <returns>Always null.</returns>
    
    public
    sealed override MethodBase
    SelectMethod(
        BindingFlags bindingAttr, 
        MethodBase[] match, 
        Type[] types, 
        ParameterModifier[] modifiers
    )
    {
        return null;
    }

    /// <summary>Change type.</summary>
    /// <param name="value">The value.</param>
    /// <param name="changeType">The change type.</param>
    /// <param name="culture">Information describing the culture.</param>
    /// <returns>The converted value.</returns>
    
    public
    sealed override object
    ChangeType(
        object value,
        Type changeType,
        CultureInfo culture
    )
    {
        // Uses the current culture, not the culture passed in.
        return Convert.ChangeType(value, changeType);
    }

    /// <summary>Select property.</summary>
    /// <param name="bindingAttr">Attributes for controlling the binding.</param>
    /// <param name="match">The match.</param>
    /// <param name="returnType">Type of the return.</param>
    /// <param name="indexes">Type of the index.</param>
    /// <param name="modifiers">The parameter modifiers.</param>
    /// <returns>Always null.</returns>

    public
    sealed override PropertyInfo
    SelectProperty(
        BindingFlags bindingAttr, 
        PropertyInfo[] match,
        Type returnType, 
        Type[] indexes,
        ParameterModifier[] modifiers
    )
    {
        return null;
    }

    /// <summary>
    /// Selects a field; not supported.
    /// </summary>
    /// <param name="bindingAttr">A bitmask comprised of one or more
    /// 						  BindingFlags that specify how the search is conducted.</param>
    /// <param name="match">The match.</param>
    /// <param name="value">The current value.</param>
    /// <param name="culture">Information describing the culture.</param>
    /// <returns>Always null.</returns>
    
    public
    sealed override FieldInfo
    BindToField(
        BindingFlags bindingAttr,
        FieldInfo[] match,
        object value,
        CultureInfo culture
    )
    {
        return null;
    }

    /// <summary>Reorder argument array.</summary>
    /// <param name="args">[in,out] The arguments.</param>
    /// <param name="state">The state object.</param>
    
    public
    sealed override void 
    ReorderArgumentArray(
        ref object[] args,
        object state
        )
    {
    }
    
    private static ClrBinder m_Instance = new ClrBinder();

};
