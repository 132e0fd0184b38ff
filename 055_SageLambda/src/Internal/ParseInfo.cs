using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;

namespace Sage.Lambda.Internal
{
    /// <summary>
    /// The break and continue labels of one enclosing loop or switch; each is made on first use.
    /// </summary>
    public class JumpInfo
    {
        public LabelExpression BreakLabel { get; set; }

        public LabelExpression ContinueLabel { get; set; }
    }

    /// <summary>
    /// Parse state of one lambda body: its scopes, loops, labels, return label and the parameters
    /// it refers to. A nested lambda gets its own, which sees the enclosing locals and parameters.
    /// </summary>
    public class ParseInfo
    {
        private readonly ParseInfo _parent;
        private readonly Dictionary<string, LabelExpression> _labels = new Dictionary<string, LabelExpression>();
        private readonly Dictionary<string, Token> _definedLabels = new Dictionary<string, Token>();

        public ParseInfo()
        {
        }

        /// <summary>
        /// A nested lambda: every local visible in the parent is inherited.
        /// </summary>
        public ParseInfo(ParseInfo parent)
        {
            _parent = parent ?? throw new ArgumentNullException(nameof(parent));
            InheritedVariables = new Dictionary<string, ParameterExpression>();
            foreach (var scope in parent.LocalVariableStack.Reverse())
            {
                foreach (var pair in scope)
                {
                    InheritedVariables[pair.Key] = pair.Value;
                }
            }
        }

        public Stack<JumpInfo> JumpInfoStack { get; } = new Stack<JumpInfo>();

        public Stack<Dictionary<string, ParameterExpression>> LocalVariableStack { get; } = new Stack<Dictionary<string, ParameterExpression>>();

        public Dictionary<string, ParameterExpression> InheritedVariables { get; }

        public List<ParameterExpression> ReferredParameterList { get; } = new List<ParameterExpression>();

        public LabelExpression ReturnLabel { get; set; }

        public bool IsNested => _parent != null;

        public bool InDeclaration { get; set; }

        public bool InRefOrOut { get; set; }

        public bool IsConditional { get; set; }

        /// <summary>
        /// The innermost local of that name, or null.
        /// </summary>
        public ParameterExpression GetReferredVariable(string name)
        {
            foreach (var scope in LocalVariableStack)
            {
                if (scope.TryGetValue(name, out var variable))
                {
                    return variable;
                }
            }
            return null;
        }

        /// <summary>
        /// The lambda parameter of that name, made on first reference. A declared inline parameter
        /// belongs to this lambda; any other name (a host parameter) to the outermost lambda,
        /// unless an enclosing lambda already has it.
        /// </summary>
        public ParameterExpression GetReferredParameter(Type type, string name)
        {
            for (var info = this; info != null; info = info._parent)
            {
                var found = info.ReferredParameterList.FirstOrDefault(p => p.Name == name);
                if (found != null)
                {
                    return found;
                }
            }
            var owner = this;
            while (!InDeclaration && owner._parent != null)
            {
                owner = owner._parent;
            }
            var parameter = Expression.Parameter(type, name);
            owner.ReferredParameterList.Add(parameter);
            return parameter;
        }

        /// <summary>
        /// The label of that name, made here when a goto comes before the label itself.
        /// </summary>
        public LabelExpression GetLabel(string name)
        {
            if (!_labels.TryGetValue(name, out var label))
            {
                label = Expression.Label(Expression.Label(name));
                _labels.Add(name, label);
            }
            return label;
        }

        /// <summary>
        /// Places the label "name:" here; a name may be placed once.
        /// </summary>
        public Expression DefineLabel(Token name)
        {
            Parser.Assert(!_definedLabels.ContainsKey(name.Value), $"The label '{name.Value}' is a duplicate.", name);
            _definedLabels.Add(name.Value, name);
            return GetLabel(name.Value);
        }

        /// <summary>
        /// Every label a goto names must have been placed.
        /// </summary>
        public void CheckLabels()
        {
            foreach (var name in _labels.Keys)
            {
                Parser.Assert(_definedLabels.ContainsKey(name), $"No such label '{name}' within the scope of the goto statement.", (Token)null);
            }
        }
    }

    /// <summary>
    /// Named values handed to scripts: parameters (looked up by name when a lambda runs) and
    /// variables (declared as locals holding their value).
    /// </summary>
    public class ParameterStore : Dictionary<string, object>
    {
        public Type GetParameterType(string name) => this[name]?.GetType() ?? typeof(object);
    }

    /// <summary>
    /// Compares types by their full name.
    /// </summary>
    public class DeclaringTypeComparer : IEqualityComparer<Type>
    {
        public bool Equals(Type x, Type y) => string.Equals(x?.FullName, y?.FullName);

        public int GetHashCode(Type obj) => obj?.FullName?.GetHashCode() ?? 0;
    }
}
