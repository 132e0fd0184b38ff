/*
 * Represents a parsed SELECT statement as six lists of pattern eaters, one per clause, and wraps
 * each list in its own clause object when the query is constructed. The clause properties only
 * return those objects. FieldsInvolved gathers table-and-field pairs from the SELECT, FROM and
 * WHERE clauses into one list without duplicates. TableFieldsInvolved narrows that list to a
 * single table.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using SQL_Planner.SELECTStatement;
using SQL_Planner.Interfaces;

namespace SQL_Planner.SQL_Execution
{
    public class SELECTQuery
    {
        //2014-07-17 - split sql statement parts into whtever has been eated - don't neec to track the positions if the order is maintained as it is above - the order could change if user modifies query manually or someday cause through the UI we give them
        private List<ISQLPatternEater> _SELECT;
        private List<ISQLPatternEater> _FROM;
        private List<ISQLPatternEater> _WHERE;
        private List<ISQLPatternEater> _GROUPBY;
        private List<ISQLPatternEater> _HAVING;
        private List<ISQLPatternEater> _ORDERBY;

        /// <summary>
        /// Built once in the constructor, so each property below returns the same clause instance
        /// on every read.
        /// </summary>
        private SELECTClause _SELECTClause;
        private FROMClause _FROMClause;
        private WHEREClause _WHEREClause;
        private GROUPBYClause _GROUPBYClause;
        private HAVINGClause _HAVINGClause;
        private ORDERBYClause _ORDERBYClause;
       
        public SELECTClause SELECT
        {
            get { return _SELECTClause; }
        }

        public FROMClause FROM
        {
            get { return _FROMClause; }
        }

        public WHEREClause WHERE
        {
            get { return _WHEREClause; }
        }

        public GROUPBYClause GROUPBY
        {
            get { return _GROUPBYClause; }
        }

        public HAVINGClause HAVING
        {
            get { return _HAVINGClause; }
        }

        public ORDERBYClause ORDERBY
        {
            get { return _ORDERBYClause; }
        }

        //2014-08-02 these are fields obtained from SQL SELECT statement TableName:FieldName syntax only a s are needed for running through evdavia
        // we might need more info later
        public List<TABLEFIELDSPECIFIER> FieldsInvolved
        {
            get
            {
                // A new list is built on every read, with duplicates removed by comparing
                // upper-cased table and field names. The first spelling seen is kept: if SELECT
                // gives Orders.Qty and FROM gives orders.QTY and Items.Sku, the result is
                // Orders.Qty followed by Items.Sku.
                List<TABLEFIELDSPECIFIER> fis = new List<TABLEFIELDSPECIFIER>();
                bool isAlreadyFi = false;
                // SELECT fields are scanned first, so their order and spelling take precedence
                // over the later clauses.
                foreach (TABLEFIELDSPECIFIER fi in this.SELECT.FieldsInvolved)
                {
                    isAlreadyFi = false;
                    foreach (TABLEFIELDSPECIFIER fiExisting in fis)
                    {
                        if (fiExisting.TableName.ToUpper() == fi.TableName.ToUpper() && fiExisting.FieldName.ToUpper() == fi.FieldName.ToUpper())
                        {
                            isAlreadyFi = true;
                            break;
                        }
                    }
                    if (!isAlreadyFi)
                    {
                        fis.Add(fi);
                    }
                }
                // A FROM field is added only when no pair already collected matches it, ignoring
                // case.
                foreach (TABLEFIELDSPECIFIER fi in this.FROM.FieldsInvolved)
                {
                    isAlreadyFi = false;
                    foreach (TABLEFIELDSPECIFIER fiExisting in fis)
                    {
                        if (fiExisting.TableName.ToUpper() == fi.TableName.ToUpper() && fiExisting.FieldName.ToUpper() == fi.FieldName.ToUpper())
                        {
                            isAlreadyFi = true;
                            break;
                        }
                    }
                    if (!isAlreadyFi)
                    {
                        fis.Add(fi);
                    }
                }
                // WHERE is scanned last; fields from GROUP BY, HAVING and ORDER BY are not
                // gathered here.
                foreach (TABLEFIELDSPECIFIER fi in this.WHERE.FieldsInvolved)
                {
                    isAlreadyFi = false;
                    foreach (TABLEFIELDSPECIFIER fiExisting in fis)
                    {
                        if (fiExisting.TableName.ToUpper() == fi.TableName.ToUpper() && fiExisting.FieldName.ToUpper() == fi.FieldName.ToUpper())
                        {
                            isAlreadyFi = true;
                            break;
                        }
                    }
                    if (!isAlreadyFi)
                    {
                        fis.Add(fi);
                    }
                }
                // Each read returns a fresh list, so adding to or removing from it does not change
                // what later reads return.
                return fis;
            }
        }

        public List<TABLEFIELDSPECIFIER> TableFieldsInvolved(string tableName)
        {
            List<TABLEFIELDSPECIFIER> tFIs = new List<TABLEFIELDSPECIFIER>();
            // Works on the already de-duplicated FieldsInvolved, so each pair appears at most
            // once. The table match ignores case, and when no field belongs to the table the
            // result is an empty list.
            foreach (TABLEFIELDSPECIFIER fi in this.FieldsInvolved)
            {
                if (fi.TableName.ToUpper() == tableName.ToUpper())
                {
                    tFIs.Add(fi);
                }
            }
            return tFIs;
        }


        /// <summary>
        /// Keeps the list references exactly as passed in, one per clause in SELECT, FROM, WHERE,
        /// GROUP BY, HAVING and ORDER BY order.
        /// </summary>
        public SELECTQuery(List<ISQLPatternEater> SELECT, List<ISQLPatternEater> FROM, List<ISQLPatternEater> WHERE, List<ISQLPatternEater> GROUPBY, List<ISQLPatternEater> HAVING, List<ISQLPatternEater> ORDERBY)
        {
            _SELECT = SELECT;
            _FROM = FROM;
            _WHERE = WHERE;
            _GROUPBY = GROUPBY;
            _HAVING = HAVING;
            _ORDERBY = ORDERBY;

            // Each clause object receives the same list instance stored in the field above. After
            // construction, every clause property refers to a constructed object rather than null.
            _SELECTClause = new SELECTClause(_SELECT);
            _FROMClause = new FROMClause(_FROM);
            _WHEREClause = new WHEREClause(_WHERE);
            _GROUPBYClause = new GROUPBYClause(_GROUPBY);
            _HAVINGClause = new HAVINGClause(_HAVING);
            _ORDERBYClause = new ORDERBYClause(_ORDERBY);
        }

    }
}
