/*
 * Plain holder for ISessionVariable: each property reads or writes a backing field, and two
 * constructors set all three values.
 */
namespace Evdavia.NET.Integration.Interfaces
{
    public class SessionVariable : ISessionVariable
    {
        /// <summary>
        /// The properties read and write these fields with no checks, so a null name or value is
        /// stored as given.
        /// </summary>
        private string _Name;
        private string _Value;
        private bool _VisibleAsSystemVariable;

        public string Name
        {
            get
            {
                return _Name;
            }

            set
            {
                _Name = value;
            }
        }

        public string Value
        {
            get
            {
                return _Value;
            }

            set
            {
                _Value = value;
            }
        }

        public bool VisibleAsSystemVariable
        {
            get
            {
                return _VisibleAsSystemVariable;
            }

            set
            {
                _VisibleAsSystemVariable = value;
            }
        }
        /// <summary>
        /// The two-argument form sets VisibleAsSystemVariable to false, so new SessionVariable("a",
        /// "b") is not visible as a system variable.
        /// </summary>
        public SessionVariable(string Name, string Value)
        {
            this.Name = Name;
            this.Value = Value;
            this.VisibleAsSystemVariable = false;
        }

        /// <summary>
        /// Sets all three values through the properties rather than the fields; since the setters
        /// hold no logic, both paths give the same result.
        /// </summary>
        public SessionVariable(string Name, string Value, bool VisibleAsSystemVariable)
        {
            this.Name = Name;
            this.Value = Value;
            this.VisibleAsSystemVariable = VisibleAsSystemVariable;
        }
    }
}
