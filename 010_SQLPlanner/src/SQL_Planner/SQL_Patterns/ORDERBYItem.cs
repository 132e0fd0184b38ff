/*
 * Matches one ORDER BY entry: an operand, optionally followed by whitespace and an ASC or DESC
 * keyword. TryEatMixed records the operand and the direction in private fields, copies the matched
 * tokens into ConsumedParts, and replaces Parts with the result. ToString then rebuilds the entry
 * from those fields rather than from the raw tokens. An entry contributes no fields and takes no
 * field assignment.
 */
using System;
using System.Collections.Generic;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using SQL_Planner.SQL_Token_Types.Keywords;
using static SQL_Planner.Utilities;

namespace SQL_Planner.SQL_Patterns
{
    public class ORDERBYItem : ISQLPatternEater
    {
        /// <summary>
        /// The operand being sorted on. It is set only when the token at itsp is an IOperand.
        /// </summary>
        private IOperand _OrderByItem;

        /// <summary>
        /// The ASC or DESC token, or null when no direction was matched.
        /// </summary>
        private ISQLEater _ASC_DESC;

        public ORDERBYItem()
        {
            this.ConsumedParts = new List<object>();
        }

        #region ISQLPatternEater Members

        public List<object> ConsumedParts { get; set; }

        public List<object> Parts { get; set; }

        public IOperand OrderByField
        {
            get
            {
                return this._OrderByItem;
            }
        }

        public ISQLEater ASC_DESC
        {
            get
            {
                return this._ASC_DESC;
            }
        }

        public List<ISQLEater> AtePortion{get;set;}

        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// itsp must index an existing token. If that token is not an IOperand, the result is empty
        /// and nothing is consumed.
        /// </summary>
        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            List<object> retVal = new List<object>();

            if (tokensOrPatterns[itsp] is IOperand)
            {
                retVal.Add(tokensOrPatterns[itsp]);
                this.ConsumedParts.Add(tokensOrPatterns[itsp]);
                this._OrderByItem = tokensOrPatterns[itsp] as IOperand;

                // With at least three tokens left, whitespace and ASC or DESC after the operand
                // are taken as its direction; otherwise the operand alone is the item.
                if (tokensOrPatterns.Count - itsp >= 3)
                    if (tokensOrPatterns[itsp + 1].GetType() == typeof(WhiteSpaceSequence)
                        && (tokensOrPatterns[itsp + 2].GetType() == typeof(ASC) || tokensOrPatterns[itsp + 2].GetType() == typeof(DESC)))
                    {
                        retVal.Add(tokensOrPatterns[itsp + 1]);
                        retVal.Add(tokensOrPatterns[itsp + 2]);
                        // ConsumedParts records the same tokens as the returned list.
                        this.ConsumedParts.Add(tokensOrPatterns[itsp + 1]);
                        this.ConsumedParts.Add(tokensOrPatterns[itsp + 2]);
                        this._ASC_DESC = tokensOrPatterns[itsp + 2] as ISQLEater;
                    }
                    else
                        this._ASC_DESC = null;
            }

            // Parts is replaced on every call, even when nothing matched, so it always reflects
            // the latest attempt.
            this.Parts = retVal;

            return retVal;
        }

        public override string ToString()
        {
            return this.ToString(null);
        }

        /// <summary>
        /// The operand goes through GetCorrectToString with the renamer, but the direction is
        /// printed as is. For example, an operand printing "name" with DESC gives "name DESC".
        /// </summary>
        public string ToString(Renamer renamer)
        {
            string retValue = "";

            retValue = Utilities.GetCorrectToString(this.OrderByField, renamer);

            if (this.ASC_DESC != null)
                retValue += " " + this.ASC_DESC.ToString();

            return retValue;
        }

        #endregion


        #region IDoInvolveFields Members


        /// <summary>
        /// Returns a new empty list, so ORDER BY items report no involved fields. Assigning the
        /// property throws.
        /// </summary>
        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                return new List<TABLEFIELDSPECIFIER>();
            }
            set
            {
                throw new NotImplementedException();
            }
        }

        #endregion
    }
}
