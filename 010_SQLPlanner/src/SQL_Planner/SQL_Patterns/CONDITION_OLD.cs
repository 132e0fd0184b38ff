/*
 * Recognises one comparison in a list of already tokenised SQL parts: an optional AND or OR, a
 * left operand, a Comparator and a right operand. Each operand may be an aggregate, a table field
 * specifier, a quoted string or a number. TryEat hands these four option groups to
 * Utilities.TryEatMixedBag, keeps the matched parts on the instance and reports what it took and
 * what is left. ToString rebuilds the condition text from that stored state, optionally passing
 * field and aggregate operands through a renamer, so it depends on an earlier successful TryEat.
 */
using System;
using System.Collections.Generic;
using Evdavia.UNISQL;
using SQL_Planner.Interfaces;
using SQL_Planner.SQL_Token_Types.Keywords;
using SQL_Planner.SQL_Token_Types.Literals;
using SQL_Planner.SQL_Patterns.AGGREGATEPatterns;
using SQL_Planner.SQL_Patterns.DatabasePatterns;

namespace SQL_Planner.SQL_Patterns
{
    public class CONDITION_OLD : ISQLPatternEater, IConditionContainerOperand
    {

        /// <summary>
        /// Holds the part matched at index 0; ToString prints it only when it is not null.
        /// </summary>
        private SQL_Planner.Interfaces.ISQLEater _booleanOperator;
        /// <summary>
        /// Operands are typed as object because a match can give any of four unrelated types;
        /// ToString tells them apart by exact runtime type.
        /// </summary>
        private object _LHS;
        private Comparator _comparator;      
        private object _RHS;

        public SQL_Planner.Interfaces.ISQLEater BooleanOperator
        {
            get
            {
                return _booleanOperator;
            }

            set
            {
                _booleanOperator = value;
            }
        }

        
        public object LHS
        {
            get
            {
                return _LHS;
            }           
        }

        public object RHS
        {
            get
            {
                return _RHS;
            }
        }

        public Comparator Comparator
        {
            get
            {
                return _comparator;
            }
        }
        

        public List<ISQLEater> AtePortion { get; set; }

        public PatternEatResult TryEat(List<ISQLEater> sqlParts)
        {
            // The result starts as a failure with empty, non-null lists and is returned unchanged
            // on a miss, so callers can read its lists without null checks.
            PatternEatResult result = new PatternEatResult();

            result.AteSomething = false;
            result.AtePortion = new List<ISQLEater>();
            result.OriginalBeforEat = new List<ISQLEater>();
            result.PatternEater = this;
            result.Remaining = new List<ISQLEater>();

            //FIELDVALUE := ["AND"/"OR"], [AGGREGATE/TABLEFIELDSPECIFIER/STRING/NUMBER], COMPARATOR, [AGGREGATE/TABLEFIELDSPECIFIER/STRING/NUMBER]

            Type[] BOOLEANOPTIONS = { typeof(AND), typeof(OR), null };           
            Type[] OPTION1 = { typeof(AGGREGATE), typeof(TABLEFIELDSPECIFIER) , typeof(SingleQuoteStringLiteral), typeof(NumberLiteral) };
            Type[] COMPARATOROPTIONS = { typeof(Comparator) };
            Type[] OPTION2 = { typeof(AGGREGATE), typeof(TABLEFIELDSPECIFIER), typeof(SingleQuoteStringLiteral), typeof(NumberLiteral) };

            // The order of the option groups fixes the meaning of MatchParts: index 0 is the
            // boolean operator, 1 the left operand, 2 the comparator and 3 the right operand.
            MixedBagEatResult mbRes = Utilities.TryEatMixedBag(new Type[][]{ BOOLEANOPTIONS, OPTION1, COMPARATOROPTIONS, OPTION2 }, sqlParts);

            if (mbRes.IsMatch)
            {
                // Instance fields are written only on a match; a failed call leaves the values
                // from any earlier successful call in place.
                _booleanOperator = mbRes.MatchParts[0] as ISQLEater;
                _LHS = mbRes.MatchParts[1];
                _comparator = mbRes.MatchParts[2] as Comparator;
                _RHS = mbRes.MatchParts[3];

                // The instance keeps mbRes.Consumed itself, while the result below gets the list
                // returned by CopyListOfSQLEaters.
                AtePortion = mbRes.Consumed;
                

                result.AtePortion = Utilities.CopyListOfSQLEaters(mbRes.Consumed, 0);
                result.AteSomething = true;
                result.OriginalBeforEat = Utilities.CopyListOfSQLEaters(sqlParts, 0);
                result.PatternEater = this;
                result.Remaining = mbRes.Remaining;
            }

            return result;
        }

        public override string ToString()
        {
            return ToString(null);
        }

        /// <summary>
        /// Needs a successful TryEat first, because LHS and RHS are null until then and GetType on
        /// them would throw.
        /// </summary>
        public string ToString(Utilities.Renamer renamer)
        {
            string res = "";

            if(BooleanOperator != null)
            {
                res = BooleanOperator.ToString() + " ";
            }
            else
            {
                res = "";
            }


            // Uses exact type comparison, so only an operand whose runtime type is exactly
            // TABLEFIELDSPECIFIER or AGGREGATE is renamed, and only when a renamer is given;
            // literals always print through their own ToString.
            if ((LHS.GetType() == typeof(TABLEFIELDSPECIFIER)) && (renamer != null))
            {
                res += renamer(LHS as ISQLPatternEater);
            }
            else if ((LHS.GetType() == typeof(AGGREGATE)) && (renamer != null))
            {
                res += (LHS as AGGREGATE).ToString(renamer);
            }
            else
            {
                res += LHS.ToString();
            }
            
            // The boolean operator gets one trailing space and the comparator none on either side,
            // so parts printing as AND, a.x, = and 5 give AND a.x=5.
            res += this.Comparator.ToString();


            if ((RHS.GetType() == typeof(TABLEFIELDSPECIFIER)) && (renamer != null))
            {
                res += renamer(RHS as ISQLPatternEater);
            }
            else if ((RHS.GetType() == typeof(AGGREGATE)) && (renamer != null))
            {
                res += (RHS as AGGREGATE).ToString(renamer);
            }
            else
            {
                res += RHS.ToString();
            }



            return res;
        }


        public List<object> TryEatMixed(List<object> tokensOrPatterns, object leftNeighbour, int itsp)
        {
            return null;
        }

        public List<TABLEFIELDSPECIFIER> FieldsInvolved { get; set; }
        
    }
}
