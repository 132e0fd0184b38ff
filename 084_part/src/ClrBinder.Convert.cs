using System;
using System.Reflection;

public sealed partial class ClrBinder
{
    /// <summary>Scores how well an argument fits a parameter, in the order MapArgs converts it:
    /// 0 exact, 1 assignable or by-ref, 2 enum, array wrap or Missing, 3 framework conversion, 4 none.</summary>
    private int
    CheckConvert(
        object arg,
        Type formalType,
        bool isOptional
    )
    {
        if (arg == null)
            return (formalType.IsValueType && Nullable.GetUnderlyingType(formalType) == null) ? 3 : 1;
        Type actualType = arg.GetType();
        Type elementType = formalType.IsByRef ? formalType.GetElementType() : formalType;
        if (elementType.Equals(actualType))
            return formalType.IsByRef ? 1 : 0;
        if (elementType.IsAssignableFrom(actualType))
            return 1;
        if (actualType.Equals(typeof(Missing)))
            return isOptional ? 2 : 3;
        if (elementType.IsEnum && (actualType.Equals(typeof(string)) ||
                actualType.Equals(typeof(int))))
        {
            if (actualType.Equals(typeof(int)))
                return 2;
            try { HostBridge.EnumParse(elementType, (string)arg); return 2; }
            catch (ArgumentException) { return 4; }
        }
        if (elementType.IsArray && !actualType.IsArray)
            return CheckConvert(arg, elementType.GetElementType(), false) < 4 ? 2 : 4;
        if (arg is IConvertible && typeof(IConvertible).IsAssignableFrom(elementType))
        {
            try { Convert.ChangeType(arg, elementType); return 3; }
            catch (Exception) { return 4; }
        }
        return 4;
    }
}
