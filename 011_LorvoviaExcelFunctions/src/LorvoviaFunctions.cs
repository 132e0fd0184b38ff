/*
 * Exposes general-ledger worksheet functions to Excel through Excel-DNA. Most of them answer from
 * the in-memory ReportDB tables (Accounts, MainAccounts, BeginningBalances, Budgets, Actuals) that
 * the base class supplies. Each amount function parses its Year, Period, Company and GLLink
 * arguments into value lists and an expression, then runs one summing query per company for each
 * account operand. In drill mode it instead collects detail result sets in a shared static list,
 * which a finalise step prunes, publishes and clears. Year-to-date and closing-balance figures are
 * built by calling the period functions with a "1 TO n" range, or by adding the opening balance to
 * the year-to-date actuals. A static flag tells the actuals drill-down when it is running inside a
 * closing balance, and the worksheet functions catch their exceptions and return #N/A or an error
 * string to the cell.
 */
using ExcelDna.Integration;
using Microsoft.Office.Interop.Excel;
using ValmeVex.Data.MemoryDB;
using ValmeVex.ExcelFunctions;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Lorvovia.ExcelFunctions
{
    /// <summary>
    /// Worksheet-function host that also supplies missing-account details through
    /// IMissingAccountsConfiguration. Every field is static, so calls from any cell share the
    /// drill-down list, the closing-balance flag and the company-code cache.
    /// </summary>
    public class LorvoviaFunctions : FinancialReportingBase, IMissingAccountsConfiguration
    {
        /// <summary>
        /// True only while GLClosingBalance is running. FinaliseActualDrillDown reads it to skip
        /// the single-account transaction drill-down, so the nested GLActual call publishes
        /// balance-level rows instead. Each of the four exit paths of GLClosingBalance resets it to
        /// false, and the cached replay registered by GLActual sets and then restores it around the
        /// re-run.
        /// </summary>
        private static bool _invokingGLClosingBalance = false;

        /// <summary>
        /// Holds the detail result sets gathered by the drill-down methods while DrillMode is on,
        /// one set per company for each GLLink operand. Sets are appended during Evaluate and
        /// emptied by FinaliseDrillDownGeneric or FinaliseActualDrillDown. A finalise step must run
        /// before another function starts collecting, otherwise the sets of two calls would be
        /// published together.
        /// </summary>
        private static List<IResultSet> mobjDrillRSes = new List<IResultSet>();

        /// <summary>
        /// Maps the exact Company argument text to its parsed list of codes. It is created lazily
        /// on first use and nothing in this class clears it, and blank arguments bypass it. A cache
        /// hit returns the same List instance that was stored, so callers must not modify the
        /// returned list.
        /// </summary>
        private static Dictionary<string, List<string>> getCompanyCodesCache;

        // The Accounts sheet columns that hold the account attribute codes the GL functions filter on.
        private const string ACCOUNTCATEGORY_WORKSHEET_COLUMN = "AccountCategory";
        private const string ACCOUNTGROUP_WORKSHEET_COLUMN = "AccountGroup";
        /// <summary>
        /// Also used as the join column name in both the Accounts and AccountTypes tables by the
        /// explicit GetMissingAccountDetails implementation.
        /// </summary>
        private const string ACCOUNTTYPE_WORKSHEET_COLUMN = "AccountType";
        private const string ROLLUPCODE1_WORKSHEET_COLUMN = "RollupCode1";
        private const string ROLLUPCODE2_WORKSHEET_COLUMN = "RollupCode2";
        private const string ROLLUPCODE3_WORKSHEET_COLUMN = "RollupCode3";
        private const string ROLLUPCODE4_WORKSHEET_COLUMN = "RollupCode4";

         
        #region General Functions
        /// <summary>
        /// It returns the referenced cells from the Excel utility : XlCall.xlfReftext API
        /// </summary>
        private static Range ReferenceToRange(ExcelReference xlref)
        {
            // xlfReftext with true returns the reference as A1-style text that includes its sheet,
            // and the Application.Range indexer of the Excel object model accepts that text. The
            // result is a COM Range bound to the running Excel instance.
            return ((Microsoft.Office.Interop.Excel.Application)ExcelDnaUtil.Application).Range[(string)XlCall.Excel(XlCall.xlfReftext, xlref, true)];
        }

        #endregion

        /// <summary>
        /// Requires both the company code and a valid workbook before the fiscal year is read
        /// through the base class. A MissingDataModelTablesWorksheetsException becomes #N/A, so
        /// dependent cells show not-available, while any other exception becomes the message text
        /// from GetFunctionEvalErrorString.
        /// </summary>
        [ExcelFunction(Description = "Returns the fiscal year from the general ledger",
                       Category = "Sage 100 Functions",
                       HelpTopic = "Lorvovia.ExcelFunctions.chm!9")]
        public static object GLCurrentYear([ExcelArgument("is the company code retrieved from the general ledger.")]string Company)
        {
            try
            {
                AssertFunctionParameterNotEmpty(Company, "Company");
                AssertWorkbookValid();

                return GetCurrentYear(Company);
            }
            catch (MissingDataModelTablesWorksheetsException)
            {
                return ExcelError.ExcelErrorNA;
            }
            catch (Exception exc)
            {

                return GetFunctionEvalErrorString(exc);
            }
        }

        /// <summary>
        /// Works like GLCurrentYear. The Company argument is checked before the workbook, then
        /// GetCurrentPeriod supplies the value, and the same two catches map a missing data-model
        /// worksheet to #N/A and anything else to an error string.
        /// </summary>
        [ExcelFunction(Description = "Returns the current period from the general ledger",
                       Category = "Sage 100 Functions",
                       HelpTopic = "Lorvovia.ExcelFunctions.chm!8")]
        public static object GLCurrentPeriod([ExcelArgument("is the company code retrieved from the general ledger.")]string Company)
        {
            try
            {
                AssertFunctionParameterNotEmpty(Company, "Company");
                AssertWorkbookValid();

                return GetCurrentPeriod(Company);
            }
            catch (MissingDataModelTablesWorksheetsException)
            {
                return ExcelError.ExcelErrorNA;
            }
            catch (Exception exc)
            {

                return GetFunctionEvalErrorString(exc);
            }
        }



        /// <summary>
        /// The argument may name several companies, and a blank argument is not rejected. In that
        /// case GetCompanyCodes returns every company, so the cell lists the names of all
        /// companies. For example, "A,B" yields the name of A, a comma and a space, then the name
        /// of B.
        /// </summary>
        [ExcelFunction(Description = "Returns the company name for a company code",
                       Category = "Sage 100 Functions",
                       HelpTopic = "Lorvovia.ExcelFunctions.chm!7")]
        public static object GLCompanyName([ExcelArgument("is the company code retrieved from the general ledger.")]string CompanyCode)
        {

            try
            {
                AssertWorkbookValid();

                List<string> lstCompanyNames = new List<string>();
                // Names are added in the order in which GetCompanyCodes returns the codes. A
                // non-blank argument that parses to no usable codes gives an empty list, and
                // string.Join then returns an empty string.
                foreach (string strCompanyCode in GetCompanyCodes(CompanyCode))
                {
                    lstCompanyNames.Add(GetCompanyName(strCompanyCode));
                }

                return string.Join(", ", lstCompanyNames.ToArray());


            }
            catch (MissingDataModelTablesWorksheetsException)
            {
                return ExcelError.ExcelErrorNA;
            }
            catch (Exception exc)
            {

                return GetFunctionEvalErrorString(exc);
            }

        }

        /// <summary>
        /// GLLink is passed straight to GetAccountDescription and matched literally. The amount
        /// functions, by contrast, parse GLLink into an expression of operands.
        /// </summary>
        [ExcelFunction(Description = "Returns the account description",
                       Category = "Sage 100 Functions",
                       HelpTopic = "Lorvovia.ExcelFunctions.chm!31")]
        public static object GLAccountDescription([ExcelArgument("is the company code retrieved from the general ledger.")]string Company,
                                                  [ExcelArgument("is the account code from the main accounts or accounts list retrieved from the general ledger.")]string GLLink)
        {
            try
            {
                AssertWorkbookValid();

                // GLLink is checked before Company, so when both are empty the failure reported is
                // the one for GLLink.
                AssertFunctionParameterNotEmpty(GLLink, "GLLink");
                AssertFunctionParameterNotEmpty(Company, "Company");

                return GetAccountDescription(GLLink, Company);

            }
            catch (MissingDataModelTablesWorksheetsException)
            {
                return ExcelError.ExcelErrorNA;
            }
            catch (Exception exc)
            {

                return GetFunctionEvalErrorString(exc);
            }

        }


        /// <summary>
        /// Looks in Accounts first and falls back to MainAccounts only when no account row matches.
        /// A code that exists in both tables therefore reports the Accounts description. Only the
        /// first matching row is used, and an unknown code returns an empty string rather than an
        /// error.
        /// </summary>
        private static string GetAccountDescription(string GLLink, string CompanyCode)
        {
            string strDescription = "";
            IResultSet rsAccounts = ReportDB.SELECT.COLUMN("AccountDesc").
                                                    FROM("Accounts").
                                                    WHERE.COLUMN("Account").EQUALSTO(GLLink).AND.COLUMN("CompanyCode").EQUALSTO(CompanyCode).
                                                    Execute();
            if (rsAccounts.Rows.Count > 0)
            {
                // Values is the row as an object array in selected-column order; with only
                // AccountDesc selected, index 0 is the description.
                strDescription = ((object[])rsAccounts.Rows[0].Values)[0].ToString();
            }
            else
            {
                // Main accounts use their own code and description columns, but the company filter
                // is the same.
                IResultSet rsMainAccounts = ReportDB.SELECT.COLUMN("MainAccountDesc").
                                                            FROM("MainAccounts").
                                                            WHERE.COLUMN("MainAccountCode").EQUALSTO(GLLink).AND.COLUMN("CompanyCode").EQUALSTO(CompanyCode).
                                                            Execute();
                if (rsMainAccounts.Rows.Count > 0)
                {
                    strDescription = ((object[])rsMainAccounts.Rows[0].Values)[0].ToString();
                }
            }

            return strDescription;
        }

        /// <summary>
        /// Explicit implementation: a call made through IMissingAccountsConfiguration reaches this
        /// version, while a call on a LorvoviaFunctions reference reaches the public method of the
        /// same signature further down. This version filters by account key and company, joins
        /// AccountTypes for the type description and uses fixed English column captions.
        /// </summary>
        IResultSet IMissingAccountsConfiguration.GetMissingAccountDetails(Database reportDB, List<UniqueAccountId> missingAccountKeys)
        {
            // cycle through the missing accounts and get a list of company codes
            // we also want the account keys as we get better performance using either of the two numbers
            // when selecting from the reportDB
            object[] arrCompanyCodes = (from missingAccount in missingAccountKeys
                                        select missingAccount.Company).Distinct().ToArray();

            // Keys and companies are de-duplicated independently. The WHERE clause therefore
            // accepts any row whose key is in the key list and whose company is in the company
            // list, so a key that was paired with one company in the input can match a row of
            // another listed company.
            object[] arrAccountKeys = (from missingAccount in missingAccountKeys
                                       select missingAccount.AccountKey).Distinct().ToArray();

            // DISTINCT collapses duplicate output rows. The inner join drops any account whose
            // AccountType has no AccountTypes row for the same company, so such an account is
            // missing from the result.
            return reportDB.SELECT.DISTINCT.
                COLUMN("Accounts", "CompanyCode").AS("Company Code").
                COLUMN("Accounts", "Account").AS("Account").
                COLUMN("Accounts", "AccountDesc").AS("Account Description").
                COLUMN("Accounts", "AccountCategoryDesc").AS("Account Category").
                COLUMN("Accounts", "AccountGroupDesc").AS("Account Group").
                COLUMN("AccountTypes", "AccountTypeDesc").AS("Account Type").
                FROM("Accounts").
                INNERJOIN("AccountTypes").ON.
                COLUMN("Accounts", "CompanyCode").EQUALSTO.COLUMN("AccountTypes", "CompanyCode").AND.
                COLUMN("Accounts", ACCOUNTTYPE_WORKSHEET_COLUMN).EQUALSTO.COLUMN("AccountTypes", ACCOUNTTYPE_WORKSHEET_COLUMN).
                WHERE.
                COLUMN("Accounts", "AccountKey").IN(arrAccountKeys).
                AND.
                COLUMN("Accounts", "CompanyCode").IN(arrCompanyCodes).
                Execute();
        }

        #region "Actual/Budget/Proof amounts"


        
        /// <summary>
        /// Sums opening balances for one or more fiscal years over the accounts chosen by GLLink,
        /// the companies and the optional attribute filters. There is no period argument, because
        /// BeginningBalances is filtered by year only. Company is not required: a blank Company
        /// covers every company returned by GetCompanies. In drill mode the evaluator returns 0 for
        /// each operand, so the amount is whatever Evaluate makes of those zeros, and the detail
        /// goes to the drill-down result sets.
        /// </summary>
        [CanDrillDownToBalance]
        [ExcelFunction(IsExceptionSafe = true, Description = "Returns the opening balance general ledger amount",
                       Category = "Sage 100 Functions",
                       HelpTopic = "Lorvovia.ExcelFunctions.chm!3")]
        public static object GLOpeningBalance([ExcelArgument("is the account code from the main accounts or accounts list retrieved from the general ledger.")]string GLLink,
                                              [ExcelArgument("is the fiscal year to return data on. A fiscal year is a period that a company uses for accounting purposes. The fiscal year may or may not be the same as a calendar year.")]string Year,
                                              [ExcelArgument("is the company code retrieved from the general ledger.")]string Company,
                                              [ExcelArgument("is an account category code retrieved from the general ledger.")]string AccountCategoryCode,
                                              [ExcelArgument("is an account group code retrieved from the general ledger.")]string AccountGroupCode,
                                              [ExcelArgument("is an optional account type code retrieved from the general ledger.")]string AccountTypeCode,
                                              [ExcelArgument("is a reporting tree unit in the format : Treename>Parent>Parent>unit.  For example, Worldwide Enterprises>New York>NY Sales>NY Retail Sales")]string ReportTreeUnitPath,
                                              [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType1Code,
                                              [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType2Code,
                                              [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType3Code,
                                              [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType4Code)
        {
            try
            {
                AssertWorkbookValid();

                // ensure that the function parameters are there
                AssertFunctionParameterNotEmpty(Year, "Year");

                // Year may be an expression. DistinctYearsObjectArray gives each year once, as
                // objects ready for the IN filter, so a year repeated in the argument is not
                // summed twice.
                object[] years = GetGLYearExpression(Year).DistinctYearsObjectArray;
                List<string> companies = GetCompanyCodes(Company);
                // Parses the GLLink text into an expression of operands. Evaluate below receives
                // evalFn, which maps one operand to an amount, and the expression decides how
                // those amounts are combined.
                GLLinkExpression glConditionExpression = GetGLLinkExpression(GLLink);

                // Both lambdas capture the years and companies already parsed above, so parsing
                // happens once per call however many operands the expression holds.
                Func<GLLinkOperand, double> evalFn = null;
                if (DrillMode)
                {
                    // Drill mode swaps in a collector that queues detail rows in mobjDrillRSes and
                    // returns 0 for the operand.
                    evalFn = (gllinkoperand) =>
                                                    {
                                                        return GetOpeningBalanceDrillDown(gllinkoperand,
                                                                                    years,
                                                                                    companies,
                                                                                    AccountCategoryCode,
                                                                                    AccountGroupCode,
                                                                                    AccountTypeCode,
                                                                                    ReportTreeUnitPath,
                                                                                    RollupType1Code,
                                                                                    RollupType2Code,
                                                                                    RollupType3Code,
                                                                                    RollupType4Code);
                                                    };
                }
                else
                {
                    // The normal evaluator returns the opening balance of one operand, summed
                    // across all the listed companies.
                    evalFn = (gllinkoperand) =>
                                                {
                                                    return GetOpeningBalance(gllinkoperand,
                                                                                    years,
                                                                                    companies,
                                                                                    AccountCategoryCode,
                                                                                    AccountGroupCode,
                                                                                    AccountTypeCode,
                                                                                    ReportTreeUnitPath,
                                                                                    RollupType1Code,
                                                                                    RollupType2Code,
                                                                                    RollupType3Code,
                                                                                    RollupType4Code);
                                                };
                }

                double dblOpeningBalance = glConditionExpression.Evaluate(evalFn);


                // In cache mode, registers a closure that re-runs GLOpeningBalance with the same
                // raw arguments, tagged with the function name. Whenever CacheFunctionCall invokes
                // it, the replay re-parses and re-queries everything from scratch.
                if (CacheFunctionCallMode)
                {
                    CacheFunctionCall(() =>
                                        {
                                            return GLOpeningBalance(GLLink,
                                                                Year,
                                                                Company,
                                                                AccountCategoryCode,
                                                                AccountGroupCode,
                                                                AccountTypeCode,
                                                                ReportTreeUnitPath,
                                                                RollupType1Code,
                                                                RollupType2Code,
                                                                RollupType3Code,
                                                                RollupType4Code);
                                        }, "GLOpeningBalance");
                }

                // Runs only after Evaluate has returned, so the detail sets of every company and
                // operand are published together and the shared list is emptied for the next call.
                if (DrillMode)
                    FinaliseDrillDownGeneric();

                return dblOpeningBalance;
            }
            catch (MissingDataModelTablesWorksheetsException)
            {
                // A missing data-model worksheet becomes #N/A. GLClosingBalance depends on this
                // value coming back as an ExcelError rather than as text.
                return ExcelError.ExcelErrorNA;
            }
            catch (Exception exc)
            {

                return GetFunctionEvalErrorString(exc);
            }
        }

        /// <summary>
        /// Runs one SUM query per company and adds the results. For example, companies A and B with
        /// opening balances 100 and -40 give 60 for the operand. Account keys are looked up per
        /// company because GetMatchingAccountKeysArray takes the company, and the query then pins
        /// CompanyCode to that same company.
        /// </summary>
        private static double GetOpeningBalance(GLLinkOperand gllinkoperand,
                                                object[] years,
                                                List<string> companies,
                                                string AccountCategoryCode,
                                                string AccountGroupCode,
                                                string AccountTypeCode,
                                                string ReportTreeUnitPath,
                                                string RollupType1Code,
                                                string RollupType2Code,
                                                string RollupType3Code,
                                                string RollupType4Code)
        {
            double dblOpeningBalance = 0;

            foreach (string strCompany in companies)
            {
                // gllinkoperand is passed by ref, so any reassignment GetMatchingAccountKeysArray
                // makes carries into the next company's lookup in this loop. The attribute array
                // is rebuilt for each company with the same content. The aggregate query yields
                // one row, and its first value is converted to double.
                dblOpeningBalance += Convert.ToDouble(((object[])ReportDB.SELECT.SUM("BeginningBalance").
                                                    FROM("BeginningBalances").
                                                    WHERE.
                                                    COLUMN("AccountKey").IN(GetMatchingAccountKeysArray(ref gllinkoperand,
                                                                                                        strCompany,
                                                                                                        ReportTreeUnitPath,
                                                                                                        GetAttributesArray(AccountCategoryCode,
                                                                                                                            AccountGroupCode,
                                                                                                                            AccountTypeCode,
                                                                                                                            RollupType1Code,
                                                                                                                            RollupType2Code,
                                                                                                                            RollupType3Code,
                                                                                                                            RollupType4Code))).
                                                    AND.COLUMN("FiscalYear").IN(years).
                                                    AND.COLUMN("CompanyCode").EQUALSTO(strCompany).
                                                    Execute().Rows[0].Values)[0]);
            }

            return dblOpeningBalance;
        }

        /// <summary>
        /// Drill-mode counterpart of GetOpeningBalance. Instead of summing, it selects each
        /// matching BeginningBalances row joined to its Accounts row and queues the result set in
        /// mobjDrillRSes, once per company. It always returns 0, so it adds nothing to the amount
        /// of the cell.
        /// </summary>
        private static double GetOpeningBalanceDrillDown(GLLinkOperand gllinkoperand,
                                                         object[] years,
                                                         List<string> companies,
                                                         string AccountCategoryCode,
                                                         string AccountGroupCode,
                                                         string AccountTypeCode,
                                                         string ReportTreeUnitPath,
                                                         string RollupType1Code,
                                                         string RollupType2Code,
                                                         string RollupType3Code,
                                                         string RollupType4Code)
        {
            foreach (string strCompany in companies)
            {
                // Keeps the column layout shared by all the drill queries: company, key, then
                // AccountNumber at index 2. FiscalPeriod is filled with the fixed text Opening
                // balance because opening balances carry no period. Amount holds GLOpeningBalance
                // formula text built from the row's account, year and company, so each line refers
                // to a single account.
                ICONDITIONTABLECOLUMN selectCommand = ReportDB.SELECT.
                                                    COLUMN("Accounts", "CompanyCode").
                                                    COLUMN("Accounts", "AccountKey").
                                                    COLUMN("Accounts", "Account").AS("AccountNumber").
                                                    COLUMN("Accounts", "AccountDesc").AS("AccountDescription").
                                                    COLUMN("BeginningBalances", "FiscalYear").VALUE("Opening balance").AS("FiscalPeriod").
                                                    STRINGTEMPLATE("=GLOpeningBalance(\"{Accounts,Account}\",{BeginningBalances,FiscalYear},\"{Accounts,CompanyCode}\")").AS("Amount").
                                                    FROM("BeginningBalances").
                                                    INNERJOIN("Accounts").ON.
                                                    COLUMN("BeginningBalances", "AccountKey").EQUALSTO.COLUMN("Accounts", "AccountKey").AND.
                                                    COLUMN("BeginningBalances", "CompanyCode").EQUALSTO.COLUMN("Accounts", "CompanyCode").
                                                    WHERE.
                                                    COLUMN("BeginningBalances", "AccountKey");

                IResultSet rsDrillDown;
                // The fluent chain is split at the AccountKey column so that the IN list can be
                // supplied here. The remaining filters match the summing query, so apart from the
                // inner join with Accounts the detail rows are the rows GetOpeningBalance sums for
                // this company.
                rsDrillDown = selectCommand.IN(GetMatchingAccountKeysArray(ref gllinkoperand,
                                                                                                        strCompany,
                                                                                                        ReportTreeUnitPath,
                                                                                                        GetAttributesArray(AccountCategoryCode,
                                                                                                                            AccountGroupCode,
                                                                                                                            AccountTypeCode,
                                                                                                                            RollupType1Code,
                                                                                                                            RollupType2Code,
                                                                                                                            RollupType3Code,
                                                                                                                            RollupType4Code))).
                                                    AND.COLUMN("BeginningBalances", "FiscalYear").IN(years).
                                                    AND.COLUMN("BeginningBalances", "CompanyCode").EQUALSTO(strCompany).
                                                    Execute();
                // One result set per company is queued even when it is empty; the finalise step
                // discards the empty ones.
                mobjDrillRSes.Add(rsDrillDown);
            }

            return 0;
        }

        
        /// <summary>
        /// Computes the opening balance plus the year-to-date actuals through the given period. For
        /// example, an opening balance of 1000 plus actuals of 250 for periods 1 to 3 gives 1250.
        /// Year and Period are checked here, but the workbook check is left to the two nested
        /// calls. BalanceType is forwarded to the actuals only, so the opening balance is never
        /// split into debit or credit.
        /// </summary>
        [CanDrillDownToBalance]
        [ExcelFunction(IsExceptionSafe = true, Description = "Returns the closing balance general ledger amount",
                       Category = "Sage 100 Functions",
                       HelpTopic = "Lorvovia.ExcelFunctions.chm!6")]
        public static object GLClosingBalance([ExcelArgument("is the account code from the main accounts or accounts list retrieved from the general ledger.")]string GLLink,
                                              [ExcelArgument("is the fiscal year to return data on. A fiscal year is a period that a company uses for accounting purposes. The fiscal year may or may not be the same as a calendar year.")]string Year,
                                              [ExcelArgument("is the period to return data on. A period is the operating cycle of a company for which accounting information is collected and reported. ")]string Period,
                                              [ExcelArgument("is the company code retrieved from the general ledger.")]string Company,
                                              [ExcelArgument("is an account category code retrieved from the general ledger.")]string AccountCategoryCode,
                                              [ExcelArgument("is an account group code retrieved from the general ledger.")]string AccountGroupCode,
                                              [ExcelArgument("is an optional account type code retrieved from the general ledger.")]string AccountTypeCode,
                                              [ExcelArgument("is a reporting tree unit in the format : Treename>Parent>Parent>unit.  For example, Worldwide Enterprises>New York>NY Sales>NY Retail Sales")]string ReportTreeUnitPath,
                                              [ExcelArgument("is to determine whether only debit amounts or only credit amounts must be retrieved. For example, type Debit or Credit.")]string BalanceType,
                                              [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType1Code,
                                              [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType2Code,
                                              [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType3Code,
                                              [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType4Code)
        {


            try
            {
                // Set before anything else so the nested GLActual sees it during its drill-down
                // finalise and publishes balance-level rows instead of opening a transaction
                // drill-down for a single account.
                _invokingGLClosingBalance = true;

                AssertFunctionParameterNotEmpty(Year, "Year");
                AssertFunctionParameterNotEmpty(Period, "Period");

                // Only an integer Period is accepted, since GLActualYTD turns it into the range "1
                // TO Period". A ranged Period fails here, before any query runs.
                AssertIsInt(Period, "Period");

                // Both nested calls run before either result is inspected, so the actuals query
                // runs even when the opening balance has already failed.
                object oResultOpening = GLOpeningBalance(GLLink,
                                              Year,
                                              Company,
                                              AccountCategoryCode,
                                              AccountGroupCode,
                                              AccountTypeCode,
                                              ReportTreeUnitPath,
                                              RollupType1Code,
                                              RollupType2Code,
                                              RollupType3Code,
                                              RollupType4Code);

                object oResultActual = GLActualYTD(GLLink,
                                            Year,
                                            Period,
                                            Company,
                                            AccountCategoryCode,
                                            AccountGroupCode,
                                            AccountTypeCode,
                                            ReportTreeUnitPath,
                                            BalanceType,
                                            RollupType1Code,
                                            RollupType2Code,
                                            RollupType3Code,
                                            RollupType4Code);

                // The nested functions report failure by returning an error string or an
                // ExcelError instead of throwing. The error from the opening balance takes
                // precedence, so a missing data-model worksheet surfaces as the #N/A it returns.
                // For the same case GLActual would return text instead.
                if ((oResultOpening is string) || (oResultOpening is ExcelError))
                {
                    _invokingGLClosingBalance = false;
                    return oResultOpening;
                }

                if ((oResultActual is string) || (oResultActual is ExcelError))
                {
                    _invokingGLClosingBalance = false;
                    return oResultActual;
                }

                // Both results are numeric at this point, normally boxed doubles.
                double dblClosingBalance = Convert.ToDouble(oResultOpening) + Convert.ToDouble(oResultActual);

                _invokingGLClosingBalance = false;

                return dblClosingBalance;
            }
            catch (Exception exc)
            {
                // The flag must be cleared on this path too; otherwise later GLActual calls made
                // outside a closing balance would never offer a transaction drill-down.
                _invokingGLClosingBalance = false;

                return GetFunctionEvalErrorString(exc);
            }

        }




        
        /// <summary>
        /// Sums budget amounts for one budget code over the parsed years, periods, companies and
        /// GLLink operands. Period may be an expression such as "1 TO 6", which is how GLBudgetYTD
        /// builds its year-to-date figure. Unlike GLOpeningBalance, there is no separate catch for
        /// MissingDataModelTablesWorksheetsException, so that case returns an error string instead
        /// of #N/A.
        /// </summary>
        [CanDrillDownToBalance]
        [ExcelFunction(IsExceptionSafe = true, Description = "Returns the month to date general ledger budget amount",
                       Category = "Sage 100 Functions",
                       HelpTopic = "Lorvovia.ExcelFunctions.chm!4")]
        public static object GLBudget([ExcelArgument("is the account code from the main accounts or accounts list retrieved from the general ledger.")]string GLLink,
                                              [ExcelArgument("is the fiscal year to return data on. A fiscal year is a period that a company uses for accounting purposes. The fiscal year may or may not be the same as a calendar year.")]string Year,
                                              [ExcelArgument("is the period to return data on. A period is the operating cycle of a company for which accounting information is collected and reported. ")]string Period,
                                              [ExcelArgument("is the budget code retrieved from the general ledger.")]string BudgetCode,
                                              [ExcelArgument("is the company code retrieved from the general ledger.")]string Company,
                                              [ExcelArgument("is an account category code retrieved from the general ledger.")]string AccountCategoryCode,
                                              [ExcelArgument("is an account group code retrieved from the general ledger.")]string AccountGroupCode,
                                              [ExcelArgument("is an optional account type code retrieved from the general ledger.")]string AccountTypeCode,
                                              [ExcelArgument("is a reporting tree unit in the format : Treename>Parent>Parent>unit.  For example, Worldwide Enterprises>New York>NY Sales>NY Retail Sales")]string ReportTreeUnitPath,
                                              [ExcelArgument("is to determine whether only debit amounts or only credit amounts must be retrieved. For example, type Debit or Credit.")]string BalanceType,
                                              [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType1Code,
                                              [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType2Code,
                                              [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType3Code,
                                              [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType4Code)
        {
            try
            {
                AssertWorkbookValid();

                // ensure that the function parameters are there
                AssertFunctionParameterNotEmpty(Year, "Year");
                AssertFunctionParameterNotEmpty(Period, "Period");
                AssertFunctionParameterNotEmpty(BudgetCode, "BudgetCode");

                // Years and periods are independent lists, so the filter covers every combination
                // of them. For example, years Y1 and Y2 with periods 1 and 2 sum four year-period
                // pairs.
                object[] years = GetGLYearExpression(Year).DistinctYearsObjectArray;
                object[] periods = GetGLPeriodExpression(Period).DistinctPeriodsObjectArray;
                List<string> companies = GetCompanyCodes(Company);
                GLLinkExpression glConditionExpression = GetGLLinkExpression(GLLink);
                
                Func<GLLinkOperand, double> evalFn = null;
                // BalanceType picks the summed column. Null, or any text other than debit or
                // credit in any letter case, keeps BudgetAmount; "Debit" selects DebitAmount and
                // "credit" selects CreditAmount. An empty string therefore behaves like no balance
                // type at all.
                string balancecolumn = "BudgetAmount";
                if (BalanceType != null)
                {
                    switch (BalanceType.ToUpper())
                    {
                        case "DEBIT": balancecolumn = "DebitAmount"; break;
                        case "CREDIT": balancecolumn = "CreditAmount"; break;
                    }
                }

                if (DrillMode)
                {
                    // The drill-down receives the raw BalanceType rather than the column name,
                    // because it writes that text into the GLBudget formula of each row.
                    evalFn = (gllinkoperand) =>
                                                {
                                                    return GetBudgetDrillDown(gllinkoperand,
                                                                                years,
                                                                                periods,
                                                                                companies,
                                                                                BudgetCode,
                                                                                AccountCategoryCode,
                                                                                AccountGroupCode,
                                                                                AccountTypeCode,
                                                                                ReportTreeUnitPath,
                                                                                BalanceType,
                                                                                RollupType1Code,
                                                                                RollupType2Code,
                                                                                RollupType3Code,
                                                                                RollupType4Code);
                                                };
                }
                else
                {
                    evalFn = (gllinkoperand) =>
                                                {
                                                    return GetBudget(gllinkoperand,
                                                                                years,
                                                                                periods,
                                                                                companies,
                                                                                BudgetCode,
                                                                                AccountCategoryCode,
                                                                                AccountGroupCode,
                                                                                AccountTypeCode,
                                                                                ReportTreeUnitPath,
                                                                                balancecolumn,
                                                                                RollupType1Code,
                                                                                RollupType2Code,
                                                                                RollupType3Code,
                                                                                RollupType4Code);
                                                };
                }


                double dblBudget = glConditionExpression.Evaluate(evalFn);


                if (CacheFunctionCallMode)
                {
                    // Registered in the same way as in GLOpeningBalance: the closure replays
                    // GLBudget with the raw arguments, including the period text. A GLBudgetYTD
                    // call is therefore cached in its expanded "1 TO n" GLBudget form.
                    CacheFunctionCall(() =>
                                        {
                                            return GLBudget(GLLink,
                                                                Year,
                                                                Period,
                                                                BudgetCode,
                                                                Company,
                                                                AccountCategoryCode,
                                                                AccountGroupCode,
                                                                AccountTypeCode,
                                                                ReportTreeUnitPath,
                                                                BalanceType,
                                                                RollupType1Code,
                                                                RollupType2Code,
                                                                RollupType3Code,
                                                                RollupType4Code);
                                        }, "GLBudget");
                }

                // Budgets use the generic finalise, so a budget drill-down never leads to
                // transactions.
                if (DrillMode)
                    FinaliseDrillDownGeneric();

                return dblBudget;
            }
            catch (Exception exc)
            {

                return GetFunctionEvalErrorString(exc);
            }
        }

     

        
        /// <summary>
        /// Turns Period into the range "1 TO Period" and delegates to GLBudget; for example, Period
        /// 6 becomes "1 TO 6", which is expected to cover periods 1 through 6 of each given year.
        /// AssertIsInt rejects an expression such as "1 TO 3", which would otherwise produce "1 TO
        /// 1 TO 3". The workbook check and all the querying happen inside GLBudget.
        /// </summary>
        [CanDrillDownToBalance]
        [ExcelFunction(IsExceptionSafe = true, Description = "Returns the year to date general ledger budget amount",
                       Category = "Sage 100 Functions",
                       HelpTopic = "Lorvovia.ExcelFunctions.chm!5")]
        public static object GLBudgetYTD([ExcelArgument("is the account code from the main accounts or accounts list retrieved from the general ledger.")]string GLLink,
                                        [ExcelArgument("is the fiscal year to return data on. A fiscal year is a period that a company uses for accounting purposes. The fiscal year may or may not be the same as a calendar year.")]string Year,
                                        [ExcelArgument("is the period to return data on. A period is the operating cycle of a company for which accounting information is collected and reported. ")]string Period,
                                        [ExcelArgument("is the budget code retrieved from the general ledger.")]string BudgetCode,
                                        [ExcelArgument("is the company code retrieved from the general ledger.")]string Company,
                                        [ExcelArgument("is an account category code retrieved from the general ledger.")]string AccountCategoryCode,
                                        [ExcelArgument("is an account group code retrieved from the general ledger.")]string AccountGroupCode,
                                        [ExcelArgument("is an optional account type code retrieved from the general ledger.")]string AccountTypeCode,
                                        [ExcelArgument("is a reporting tree unit in the format : Treename>Parent>Parent>unit.  For example, Worldwide Enterprises>New York>NY Sales>NY Retail Sales")]string ReportTreeUnitPath,
                                        [ExcelArgument("is to determine whether only debit amounts or only credit amounts must be retrieved. For example, type Debit or Credit.")]string BalanceType,
                                        [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType1Code,
                                        [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType2Code,
                                        [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType3Code,
                                        [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType4Code)
        {
            try
            {
                // ensure that the function parameters are there
                AssertFunctionParameterNotEmpty(Year, "Year");
                AssertFunctionParameterNotEmpty(Period, "Period");
                AssertFunctionParameterNotEmpty(BudgetCode, "BudgetCode");

                AssertIsInt(Period, "Period");

                return GLBudget(GLLink,
                                Year,
                                "1 TO " + Period,
                                BudgetCode,
                                Company,
                                AccountCategoryCode,
                                AccountGroupCode,
                                AccountTypeCode,
                                ReportTreeUnitPath,
                                BalanceType,
                                RollupType1Code,
                                RollupType2Code,
                                RollupType3Code,
                                RollupType4Code);
            }
            catch (Exception exc)
            {

                return GetFunctionEvalErrorString(exc);
            }
        }

        /// <summary>
        /// Follows the same per-company summing pattern as GetOpeningBalance, over the Budgets
        /// table with the extra BudgetCode and FiscalPeriod filters. balancecolumn arrives already
        /// resolved by GLBudget and is used as the SUM column name.
        /// </summary>
        private static double GetBudget(GLLinkOperand gllinkoperand,
                                                object[] years,
                                                object[] periods,
                                                List<string> companies,
                                                string BudgetCode,
                                                string AccountCategoryCode,
                                                string AccountGroupCode,
                                                string AccountTypeCode,
                                                string ReportTreeUnitPath,
                                                string balancecolumn,
                                                string RollupType1Code,
                                                string RollupType2Code,
                                                string RollupType3Code,
                                                string RollupType4Code)
        {
            double dblBudget = 0;

            foreach (string strCompany in companies)
            {
                // Each query yields a single aggregate row; its first value is converted to double
                // and added to the running total across companies.
                dblBudget += Convert.ToDouble(((object[])ReportDB.SELECT.SUM(balancecolumn).
                                                    FROM("Budgets").
                                                    WHERE.
                                                    COLUMN("AccountKey").IN(GetMatchingAccountKeysArray(ref gllinkoperand,
                                                                                                        strCompany,
                                                                                                        ReportTreeUnitPath,
                                                                                                        GetAttributesArray(AccountCategoryCode,
                                                                                                                            AccountGroupCode,
                                                                                                                            AccountTypeCode,
                                                                                                                            RollupType1Code,
                                                                                                                            RollupType2Code,
                                                                                                                            RollupType3Code,
                                                                                                                            RollupType4Code))).
                                                    AND.COLUMN("BudgetCode").EQUALSTO(BudgetCode).
                                                    AND.COLUMN("FiscalYear").IN(years).
                                                    AND.COLUMN("FiscalPeriod").IN(periods).
                                                    AND.COLUMN("CompanyCode").EQUALSTO(strCompany).
                                                    Execute().Rows[0].Values)[0]);
            }

            return dblBudget;
        }

        /// <summary>
        /// Queues one detail result set per company, holding each matching Budgets row joined to
        /// its account. It returns 0, so it contributes nothing to the amount.
        /// </summary>
        private static double GetBudgetDrillDown(GLLinkOperand gllinkoperand,
                                                        object[] years,
                                                        object[] periods,
                                                        List<string> companies,
                                                        string BudgetCode,
                                                        string AccountCategoryCode,
                                                        string AccountGroupCode,
                                                        string AccountTypeCode,
                                                        string ReportTreeUnitPath,
                                                        string balanceType,
                                                        string RollupType1Code,
                                                        string RollupType2Code,
                                                        string RollupType3Code,
                                                        string RollupType4Code)
        {
            foreach (string strCompany in companies)
            {
                // The Amount template rebuilds a GLBudget call for one account, year, period and
                // company. BudgetCode and balanceType are pasted into the text as they are, and a
                // null balanceType concatenates as an empty string, which GLBudget reads as
                // BudgetAmount. The four empty arguments take the places of category, group, type
                // and tree unit.
                ICONDITIONTABLECOLUMN selectCommand = ReportDB.SELECT.
                                                    COLUMN("Accounts", "CompanyCode").
                                                    COLUMN("Accounts", "AccountKey").
                                                    COLUMN("Accounts", "Account").AS("AccountNumber").
                                                    COLUMN("Accounts", "AccountDesc").AS("AccountDescription").
                                                    COLUMN("Budgets", "FiscalYear").
                                                    COLUMN("Budgets", "FiscalPeriod").
                                                    STRINGTEMPLATE("=GLBudget(\"{Accounts,Account}\",{Budgets,FiscalYear},{Budgets,FiscalPeriod},\"" + BudgetCode + "\",\"{Accounts,CompanyCode}\",,,,,\"" + balanceType + "\")").AS("Amount").
                                                    FROM("Budgets").
                                                    INNERJOIN("Accounts").ON.
                                                    COLUMN("Budgets", "AccountKey").EQUALSTO.COLUMN("Accounts", "AccountKey").AND.
                                                    COLUMN("Budgets", "CompanyCode").EQUALSTO.COLUMN("Accounts", "CompanyCode").
                                                    WHERE.
                                                    COLUMN("Budgets", "AccountKey");

                IResultSet rsDrillDown;
                // The filters mirror those of GetBudget, so the detail rows come from the same
                // Budgets rows the sum covers, subject to the inner join with Accounts.
                rsDrillDown = selectCommand.IN(GetMatchingAccountKeysArray(ref gllinkoperand,
                                                                                                        strCompany,
                                                                                                        ReportTreeUnitPath,
                                                                                                        GetAttributesArray(AccountCategoryCode,
                                                                                                                            AccountGroupCode,
                                                                                                                            AccountTypeCode,
                                                                                                                            RollupType1Code,
                                                                                                                            RollupType2Code,
                                                                                                                            RollupType3Code,
                                                                                                                            RollupType4Code))).
                                                    AND.COLUMN("Budgets", "BudgetCode").EQUALSTO(BudgetCode).
                                                    AND.COLUMN("Budgets", "FiscalYear").IN(years).
                                                    AND.COLUMN("Budgets", "FiscalPeriod").IN(periods).
                                                    AND.COLUMN("Budgets", "CompanyCode").EQUALSTO(strCompany).
                                                    Execute();
                mobjDrillRSes.Add(rsDrillDown);
            }

            return 0;
        }

        
        /// <summary>
        /// Sums actual amounts for the parsed years, periods, companies and GLLink operands; it
        /// also serves GLActualYTD and, through it, GLClosingBalance. It is the only function here
        /// whose finalise may open a transaction drill-down instead of balance rows. Like GLBudget,
        /// it has no separate #N/A catch for missing data-model worksheets.
        /// </summary>
        [CanDrillDownToBalance]
        [CanDrillDownToTransactions]
        [ExcelFunction(IsExceptionSafe = true, Description = "Returns the month to date general ledger actual amount",
                       Category = "Sage 100 Functions",
                       HelpTopic = "Lorvovia.ExcelFunctions.chm!1")]
        public static object GLActual([ExcelArgument("is the account code from the main accounts or accounts list retrieved from the general ledger.")]string GLLink,
                                       [ExcelArgument("is the fiscal year to return data on. A fiscal year is a period that a company uses for accounting purposes. The fiscal year may or may not be the same as a calendar year.")]string Year,
                                       [ExcelArgument("is the period to return data on. A period is the operating cycle of a company for which accounting information is collected and reported. ")]string Period,
                                       [ExcelArgument("is the company code retrieved from the general ledger.")]string Company,
                                       [ExcelArgument("is an account category code retrieved from the general ledger.")]string AccountCategoryCode,
                                       [ExcelArgument("is an account group code retrieved from the general ledger.")]string AccountGroupCode,
                                       [ExcelArgument("is an optional account type code retrieved from the general ledger.")]string AccountTypeCode,
                                       [ExcelArgument("is a reporting tree unit in the format : Treename>Parent>Parent>unit.  For example, Worldwide Enterprises>New York>NY Sales>NY Retail Sales")]string ReportTreeUnitPath,
                                       [ExcelArgument("is to determine whether only debit amounts or only credit amounts must be retrieved. For example, type Debit or Credit.")]string BalanceType,
                                       [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType1Code,
                                       [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType2Code,
                                       [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType3Code,
                                       [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType4Code)
        {

            try
            {
                AssertWorkbookValid();

                // ensure that the function parameters are there
                AssertFunctionParameterNotEmpty(Year, "Year");
                AssertFunctionParameterNotEmpty(Period, "Period");

                object[] years = GetGLYearExpression(Year).DistinctYearsObjectArray;
                object[] periods = GetGLPeriodExpression(Period).DistinctPeriodsObjectArray;
                List<string> companies = GetCompanyCodes(Company);
                GLLinkExpression glConditionExpression = GetGLLinkExpression(GLLink);


                Func<GLLinkOperand, double> evalFn = null;
                // Uses the same BalanceType mapping as GLBudget, with ActualAmount as the default
                // column.
                string balancecolumn = "ActualAmount";
                if (BalanceType != null)
                {
                    switch (BalanceType.ToUpper())
                    {
                        case "DEBIT": balancecolumn = "DebitAmount"; break;
                        case "CREDIT": balancecolumn = "CreditAmount"; break;
                    }
                }

                if (DrillMode)
                {
                    evalFn = (gllinkoperand) =>
                                                {
                                                    return GetActualDrillDown(gllinkoperand,
                                                                                years,
                                                                                periods,
                                                                                companies,
                                                                                AccountCategoryCode,
                                                                                AccountGroupCode,
                                                                                AccountTypeCode,
                                                                                ReportTreeUnitPath,
                                                                                BalanceType,
                                                                                RollupType1Code,
                                                                                RollupType2Code,
                                                                                RollupType3Code,
                                                                                RollupType4Code);
                                                };
                }
                else
                {
                    evalFn = (gllinkoperand) =>
                                                {
                                                    return GetActual(gllinkoperand,
                                                                                years,
                                                                                periods,
                                                                                companies,
                                                                                AccountCategoryCode,
                                                                                AccountGroupCode,
                                                                                AccountTypeCode,
                                                                                ReportTreeUnitPath,
                                                                                balancecolumn,
                                                                                RollupType1Code,
                                                                                RollupType2Code,
                                                                                RollupType3Code,
                                                                                RollupType4Code);
                                                };
                }

                // In drill mode this value is built from the zeros returned per operand; the
                // detail stays in mobjDrillRSes until finalise runs.
                double dblActual = glConditionExpression.Evaluate(evalFn);


                if (CacheFunctionCallMode)
                {
                    // The closing-balance flag is captured now because the replay may run later,
                    // when the flag holds another value. During the replay the flag is set to the
                    // captured value, so the replay's drill-down finalise behaves as the original
                    // call did, and afterwards the value found at replay time is put back.
                    // GLActual catches its own exceptions, so the restore line is always reached.
                    // The closure returns 0, not the replayed amount.
                    bool bInvokingGLClosingBalance = _invokingGLClosingBalance;
                    CacheFunctionCall(() =>
                                        {
                                            bool invokingGLClosingBalance2 = _invokingGLClosingBalance;
                                            _invokingGLClosingBalance = bInvokingGLClosingBalance;
                                            GLActual(GLLink,
                                                    Year,
                                                    Period,
                                                    Company,
                                                    AccountCategoryCode,
                                                    AccountGroupCode,
                                                    AccountTypeCode,
                                                    ReportTreeUnitPath,
                                                    BalanceType,
                                                    RollupType1Code,
                                                    RollupType2Code,
                                                    RollupType3Code,
                                                    RollupType4Code);
                                            _invokingGLClosingBalance = invokingGLClosingBalance2;
                                            return 0;
                                        }, "GLActual");

                }

                // Receives the raw GLLink text together with the parsed lists so it can decide
                // whether this call narrows to exactly one account, company, year and period.
                if (DrillMode)
                    FinaliseActualDrillDown(GLLink, companies, years, periods);

                return dblActual;
            }
            catch (Exception exc)
            {
                return GetFunctionEvalErrorString(exc);
            }
        }
        #endregion

        
        /// <summary>
        /// Delegates to GLActual with Period turned into "1 TO Period"; for example, period 3
        /// becomes "1 TO 3". Only an integer Period is accepted, for the same reason as in
        /// GLBudgetYTD. When Period is above 1 the range is expected to give several periods, so
        /// the drill-down of such a call stays at balance level.
        /// </summary>
        [CanDrillDownToBalance]
        [ExcelFunction(IsExceptionSafe = true, Description = "Returns the year to date general ledger actual amount",
                       Category = "Sage 100 Functions",
                       HelpTopic = "Lorvovia.ExcelFunctions.chm!2")]
        public static object GLActualYTD([ExcelArgument("is the account code from the main accounts or accounts list retrieved from the general ledger.")]string GLLink,
                                        [ExcelArgument("is the fiscal year to return data on. A fiscal year is a period that a company uses for accounting purposes. The fiscal year may or may not be the same as a calendar year.")]string Year,
                                        [ExcelArgument("is the period to return data on. A period is the operating cycle of a company for which accounting information is collected and reported. ")]string Period,
                                        [ExcelArgument("is the company code retrieved from the general ledger.")]string Company,
                                        [ExcelArgument("is an account category code retrieved from the general ledger.")]string AccountCategoryCode,
                                        [ExcelArgument("is an account group code retrieved from the general ledger.")]string AccountGroupCode,
                                        [ExcelArgument("is an optional account type code retrieved from the general ledger.")]string AccountTypeCode,
                                        [ExcelArgument("is a reporting tree unit in the format : Treename>Parent>Parent>unit.  For example, Worldwide Enterprises>New York>NY Sales>NY Retail Sales")]string ReportTreeUnitPath,
                                        [ExcelArgument("is to determine whether only debit amounts or only credit amounts must be retrieved. For example, type Debit or Credit.")]string BalanceType,
                                        [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType1Code,
                                        [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType2Code,
                                        [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType3Code,
                                        [ExcelArgument("is the rollup type code retrieved from the general ledger.")]string RollupType4Code)
        {
            try
            {
                // ensure that the function parameters are there
                AssertFunctionParameterNotEmpty(Year, "Year");
                AssertFunctionParameterNotEmpty(Period, "Period");

                AssertIsInt(Period, "Period");

                return GLActual(GLLink,
                                Year,
                                "1 TO " + Period,
                                Company,
                                AccountCategoryCode,
                                AccountGroupCode,
                                AccountTypeCode,
                                ReportTreeUnitPath,
                                BalanceType,
                                RollupType1Code,
                                RollupType2Code,
                                RollupType3Code,
                                RollupType4Code);
            }
            catch (Exception exc)
            {
                return GetFunctionEvalErrorString(exc);
            }

        }

        /// <summary>
        /// Runs a per-company SUM over the Actuals table, using the column chosen by GLActual; the
        /// filters match GetBudget without the budget code. For example, periods 1, 2 and 3 with
        /// companies A and B give two queries whose sums are added.
        /// </summary>
        private static double GetActual(GLLinkOperand gllinkoperand,
                                        object[] years,
                                        object[] periods,
                                        List<string> companies,
                                        string AccountCategoryCode,
                                        string AccountGroupCode,
                                        string AccountTypeCode,
                                        string ReportTreeUnitPath,
                                        string balancecolumn,
                                        string RollupType1Code,
                                        string RollupType2Code,
                                        string RollupType3Code,
                                        string RollupType4Code)
        {
            double dblActual = 0;

            foreach (string strCompany in companies)
            {
                dblActual += Convert.ToDouble(((object[])ReportDB.SELECT.SUM(balancecolumn).
                                                    FROM("Actuals").
                                                    WHERE.
                                                    COLUMN("AccountKey").IN(GetMatchingAccountKeysArray(ref gllinkoperand,
                                                                                                        strCompany,
                                                                                                        ReportTreeUnitPath,
                                                                                                        GetAttributesArray(AccountCategoryCode,
                                                                                                                            AccountGroupCode,
                                                                                                                            AccountTypeCode,
                                                                                                                            RollupType1Code,
                                                                                                                            RollupType2Code,
                                                                                                                            RollupType3Code,
                                                                                                                            RollupType4Code))).
                                                    AND.COLUMN("FiscalYear").IN(years).
                                                    AND.COLUMN("FiscalPeriod").IN(periods).
                                                    AND.COLUMN("CompanyCode").EQUALSTO(strCompany).
                                                    Execute().Rows[0].Values)[0]);
            }

            return dblActual;
        }

        /// <summary>
        /// Queues one result set per company of Actuals rows joined to Accounts, and returns 0. The
        /// third column is the account number, which FinaliseActualDrillDown compares with the
        /// GLLink text.
        /// </summary>
        private static double GetActualDrillDown(GLLinkOperand gllinkoperand,
                                                        object[] years,
                                                        object[] periods,
                                                        List<string> companies,
                                                        string AccountCategoryCode,
                                                        string AccountGroupCode,
                                                        string AccountTypeCode,
                                                        string ReportTreeUnitPath,
                                                        string balanceType,
                                                        string RollupType1Code,
                                                        string RollupType2Code,
                                                        string RollupType3Code,
                                                        string RollupType4Code)
        {


            foreach (string strCompany in companies)
            {
                // The Amount template rebuilds a GLActual call for one account, year, period and
                // company, leaving the four attribute and tree arguments empty and inserting
                // balanceType as text. A null balanceType becomes "" and so selects ActualAmount
                // when the formula runs.
                ICONDITIONTABLECOLUMN selectCommand = ReportDB.SELECT.
                                                    COLUMN("Accounts", "CompanyCode").
                                                    COLUMN("Accounts", "AccountKey").
                                                    COLUMN("Accounts", "Account").AS("AccountNumber").
                                                    COLUMN("Accounts", "AccountDesc").AS("AccountDescription").
                                                    COLUMN("Actuals", "FiscalYear").
                                                    COLUMN("Actuals", "FiscalPeriod").
                                                    STRINGTEMPLATE("=GLActual(\"{Accounts,Account}\",{Actuals,FiscalYear},{Actuals,FiscalPeriod},\"{Accounts,CompanyCode}\",,,,,\"" + balanceType + "\")").AS("Amount").
                                                    FROM("Actuals").
                                                    INNERJOIN("Accounts").ON.
                                                    COLUMN("Actuals", "AccountKey").EQUALSTO.COLUMN("Accounts", "AccountKey").AND.
                                                    COLUMN("Actuals", "CompanyCode").EQUALSTO.COLUMN("Accounts", "CompanyCode").
                                                    WHERE.
                                                    COLUMN("Actuals", "AccountKey");

                IResultSet rsDrillDown;
                // The filters mirror those of GetActual, so the queued rows are the Actuals rows
                // behind this company's sum, subject to the inner join with Accounts.
                rsDrillDown = selectCommand.IN(GetMatchingAccountKeysArray(ref gllinkoperand,
                                                                                                        strCompany,
                                                                                                        ReportTreeUnitPath,
                                                                                                        GetAttributesArray(AccountCategoryCode,
                                                                                                                            AccountGroupCode,
                                                                                                                            AccountTypeCode,
                                                                                                                            RollupType1Code,
                                                                                                                            RollupType2Code,
                                                                                                                            RollupType3Code,
                                                                                                                            RollupType4Code))).
                                                    AND.COLUMN("Actuals", "FiscalYear").IN(years).
                                                    AND.COLUMN("Actuals", "FiscalPeriod").IN(periods).
                                                    AND.COLUMN("Actuals", "CompanyCode").EQUALSTO(strCompany).
                                                    Execute();
                mobjDrillRSes.Add(rsDrillDown);
            }

            return 0;
        }

        /// <summary>
        /// Publishes the drill-down collected by GLActual, and the finally block empties the shared
        /// list in every case. After discarding empty sets, it opens a transaction drill-down only
        /// when the call narrowed to exactly one row: one result set with one row, one company, one
        /// year and one period. The row's account number must also equal the GLLink text, and no
        /// GLClosingBalance may be running. Otherwise every remaining set goes to the
        /// account-balance drill-down.
        /// </summary>
        private static void FinaliseActualDrillDown(string account, List<string> companies, object[] years, object[] periods)
        {
            // Removes empty result sets one at a time and restarts the scan after each removal, so
            // no index shifts under the loop; it stops when a full scan finds none. For example,
            // sets with 0, 3 and 0 rows take two removals and a final scan, leaving only the 3-row
            // set.
            while (true)
            {
                int cIndexToRemove = -1;
                for (int ctr = 0; ctr < mobjDrillRSes.Count; ctr++)
                {
                    if ((mobjDrillRSes[ctr].Rows.Count == 0) && (mobjDrillRSes.Count > 0))
                    {
                        cIndexToRemove = ctr;
                        break;
                    }
                }
                if (cIndexToRemove == -1)
                    break;

                mobjDrillRSes.RemoveAt(cIndexToRemove);
            }
            // The account test compares index 2, the AccountNumber column of the drill query, with
            // the raw GLLink text, so a GLLink given as a range or list that happens to match one
            // account does not qualify. For example, GLActual("4000",Y,3,"A") with a single
            // Actuals row for account 4000 opens transactions, while the same call over two
            // companies does not.
            try
            {


                // Check to see if we should display transactions
                if ((!_invokingGLClosingBalance) &&
                    (mobjDrillRSes.Count == 1) &&
                    (mobjDrillRSes[0].Rows.Count == 1) &&
                    (companies != null) &&
                    (companies.Count == 1) &&
                    (years != null) &&
                    (years.Length == 1) &&
                    (account == ((object[])mobjDrillRSes[0].Rows[0].Values)[2].ToString()) &&
                    (periods != null) &&
                    (periods.Length == 1))
                {
                    string strCaption = "Report Designer - Transactions 1-0";

                    // The drill-down object is built for the single company and then given named
                    // @NAME@ parameters: the company code as tenant id, the start and end dates of
                    // the period, and the key and number of the account.
                    AccountTransactionDrillDownViaIntelligence accountTransactionDrillDown =
                        new AccountTransactionDrillDownViaIntelligence(FinancialReportingBase.ExcelApplication, companies[0].ToString(), strCaption, "");

                    // Account details are read again for the GLLink in the single company. The
                    // period dates use the Company from that record together with the one year and
                    // period, converted to long.
                    Account accountInfo = FinancialReportingBase.GetAccount(account, companies[0].ToString());


                    string strStartDate = FinancialReportingBase.GetFiscalPeriodStartDate(accountInfo.Company, Convert.ToInt64(years[0]), Convert.ToInt64(periods[0]));

                    string strEndDate = FinancialReportingBase.GetFiscalPeriodEndDate(accountInfo.Company, Convert.ToInt64(years[0]), Convert.ToInt64(periods[0]));

                    accountTransactionDrillDown.AddParameter("@TENANTID@", companies[0].ToString());
                    accountTransactionDrillDown.AddParameter("@STARTDATE@", strStartDate);
                    accountTransactionDrillDown.AddParameter("@ENDDATE@", strEndDate);
                    accountTransactionDrillDown.AddParameter("@ACCOUNTKEY@", accountInfo.AccountKey);
                    accountTransactionDrillDown.AddParameter("@ACCOUNTNUMBER@", accountInfo.AccountNumber);

                    // Handing the drill-down to the base class ends this call. The finally block
                    // still clears the list, and the balance-level sets are not published.
                    FinancialReportingBase.SetTransactionDrillDown(accountTransactionDrillDown);
                    return;


                }


                // Reached when any of the conditions fails: every non-empty set, possibly from
                // several companies and operands, is published at account-balance level.
                foreach (IResultSet rs in mobjDrillRSes)
                {
                    FinancialReportingBase.AddResultSetForDrillDownToAccountBalanceLevel(rs);
                }

                return;
            }
            finally
            {
                // Clears the list on both returns and on an exception. A failure while building
                // the transaction drill-down therefore still leaves the shared list empty, and the
                // exception itself goes on to the catch in GLActual.
                mobjDrillRSes.Clear();
            }
        }

        /// <summary>
        /// Builds the attribute filter as a flat list of column-name and value pairs, in the fixed
        /// order category, group, type, then rollup codes 1 to 4, skipping null or empty arguments.
        /// A value made only of spaces is not treated as blank here and becomes a filter. When
        /// every argument is null or empty it returns null rather than an empty array. For example,
        /// category "REV" and rollup code 2 "X" give AccountCategory, REV, RollupCode2, X.
        /// </summary>
        protected internal static object[] GetAttributesArray(string AccountCategory, string AccountGroup, string AccountType, string RollupType1Code, string RollupType2Code, string RollupType3Code, string RollupType4Code)
        {
            if (string.IsNullOrEmpty(AccountCategory) &&
                string.IsNullOrEmpty(AccountGroup) &&
                string.IsNullOrEmpty(AccountType) &&
                string.IsNullOrEmpty(RollupType1Code) &&
                string.IsNullOrEmpty(RollupType2Code) &&
                string.IsNullOrEmpty(RollupType3Code) &&
                string.IsNullOrEmpty(RollupType4Code))
            {
                return null;
            }

            var oList = new List<object>();

            if (!string.IsNullOrEmpty(AccountCategory))
            {
                oList.Add(ACCOUNTCATEGORY_WORKSHEET_COLUMN);
                oList.Add(AccountCategory);
            }

            if (!string.IsNullOrEmpty(AccountGroup))
            {
                oList.Add(ACCOUNTGROUP_WORKSHEET_COLUMN);
                oList.Add(AccountGroup);
            }

            if (!string.IsNullOrEmpty(AccountType))
            {
                oList.Add(ACCOUNTTYPE_WORKSHEET_COLUMN);
                oList.Add(AccountType);
            }

            if (!string.IsNullOrEmpty(RollupType1Code))
            {
                oList.Add(ROLLUPCODE1_WORKSHEET_COLUMN);
                oList.Add(RollupType1Code);
            }
            if (!string.IsNullOrEmpty(RollupType2Code))
            {
                oList.Add(ROLLUPCODE2_WORKSHEET_COLUMN);
                oList.Add(RollupType2Code);
            }
            if (!string.IsNullOrEmpty(RollupType3Code))
            {
                oList.Add(ROLLUPCODE3_WORKSHEET_COLUMN);
                oList.Add(RollupType3Code);
            }
            if (!string.IsNullOrEmpty(RollupType4Code))
            {
                oList.Add(ROLLUPCODE4_WORKSHEET_COLUMN);
                oList.Add(RollupType4Code);
            }

            return oList.ToArray();
        }

        /// <summary>
        /// Turns the Company argument into a list of codes. Blank or whitespace-only text means
        /// every company from GetCompanies and is not cached. Other text is split by
        /// GetCSVStringAsListOfValues, blank entries are dropped, and the result is cached under
        /// the exact argument text, so "A,B" and "A, B" are parsed and stored separately. A
        /// non-blank argument that yields no codes caches and returns an empty list, so each
        /// per-company loop then runs zero times.
        /// </summary>
        private static List<string> GetCompanyCodes(string userEnteredCompany)
        {

            if (getCompanyCodesCache == null)
                getCompanyCodesCache = new Dictionary<string, List<string>>();

            if (string.IsNullOrEmpty(userEnteredCompany) || string.IsNullOrWhiteSpace(userEnteredCompany))
                return FinancialReportingBase.GetCompanies();

            if (getCompanyCodesCache.ContainsKey(userEnteredCompany))
                return getCompanyCodesCache[userEnteredCompany];


            var ls = new List<string>();

            List<string> lsOrig = FinancialReportingBase.GetCSVStringAsListOfValues(userEnteredCompany);

            if (lsOrig != null)
            {
                foreach (string s in lsOrig)
                {
                    // Keep only the non-blank values
                    if ((!string.IsNullOrEmpty(s) & !string.IsNullOrWhiteSpace(s)))
                    {

                        ls.Add(s);
                    }

                }
            }


            getCompanyCodesCache.Add(userEnteredCompany, ls);

            return ls;
        }


        /// <summary>
        /// Drill finalise for the opening-balance and budget functions. It discards empty result
        /// sets with the same restart-after-removal loop as FinaliseActualDrillDown, publishes each
        /// remaining set at account-balance level and clears the shared list. It never opens a
        /// transaction drill-down.
        /// </summary>
        private static void FinaliseDrillDownGeneric()
        {
            while (true)
            {
                int cIndexToRemove = -1;
                for (int ctr = 0; ctr < mobjDrillRSes.Count; ctr++)
                {
                    if ((mobjDrillRSes[ctr].Rows.Count == 0) && (mobjDrillRSes.Count > 0))
                    {
                        cIndexToRemove = ctr;
                        break;
                    }
                }
                if (cIndexToRemove == -1)
                    break;

                mobjDrillRSes.RemoveAt(cIndexToRemove);
            }
           
            // Remaining sets are published in the order in which they were queued.
            foreach (IResultSet rs in mobjDrillRSes)
            {
                FinancialReportingBase.AddResultSetForDrillDownToAccountBalanceLevel(rs);
            }

            // Cleared so that the next drill-mode call starts with an empty list.
            mobjDrillRSes.Clear();
        }

        /// <summary>
        /// Public variant, reached through a LorvoviaFunctions reference; calls through the
        /// interface go to the explicit implementation above. It matches on account number alone
        /// across all companies, takes its column captions from the string resource table and does
        /// not join account types. Duplicate numbers in the input stay in the IN list, and DISTINCT
        /// collapses repeated output rows.
        /// </summary>
        public IResultSet GetMissingAccountDetails(Database reportDB, List<UniqueAccountId> missingAccountKeys)
        {
            // cycle through the missing accounts and get a list of account numbers
            object[] arrMissingAccounts = null;
            // The array is sized to the input count, so the account number of each missing entry
            // fills one slot, in input order.
            arrMissingAccounts = new object[missingAccountKeys.Count];

            int arrIndex = 0;
            foreach (UniqueAccountId missingAccount in missingAccountKeys)
            {
                arrMissingAccounts[arrIndex] = missingAccount.AccountNumber;
                arrIndex++;
            }

            return reportDB.SELECT.DISTINCT.
                COLUMN("Accounts", "CompanyCode").AS(IntegratedStringResourceTable.GetStringByResourceID("LISTS_ACCOUNTS_COLUMN_COMPANYCODE")).
                COLUMN("Accounts", "Account").AS(IntegratedStringResourceTable.GetStringByResourceID("LISTS_ACCOUNTS_COLUMN_ACCOUNT")).
                COLUMN("Accounts", "AccountDesc").AS(IntegratedStringResourceTable.GetStringByResourceID("LISTS_ACCOUNTS_COLUMN_ACCOUNTDESCRIPTION")).
                COLUMN("Accounts", "AccountCategoryDesc").AS(IntegratedStringResourceTable.GetStringByResourceID("LISTS_ACCOUNTTYPES_COLUMN_ACCOUNT_CATEGORY")).
                FROM("Accounts").
                WHERE.
                COLUMN("Accounts", "Account").IN(arrMissingAccounts).
                Execute();
        }
    }


}
