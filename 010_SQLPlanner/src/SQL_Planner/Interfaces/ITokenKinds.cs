namespace SQL_Planner.Interfaces
{
    /// <summary>
    /// Marker interfaces: the pattern eaters test a token or pattern for its kind with "is".
    /// </summary>
    public interface IKeyword { }
    public interface IFunction { }
    public interface IFunction0Arg : IFunction { }
    public interface IFunction1Arg : IFunction { }
    public interface IFunction2Arg : IFunction { }
    public interface IFunction3Arg : IFunction { }
    public interface IAggregateFunc { }
    public interface IArgument { }
    public interface IValue : IOperand { }
    public interface IBooleanOperator { }
    public interface IConditionContainerOperand { }
}
