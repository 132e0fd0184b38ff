using SQL_Planner;
using SQL_Planner.Interfaces;

namespace Evdavia.UNISQL.SQL_Token_Types.Database
{
    class STAR : ISQLEater
    {
        /// <summary>
        /// A star is valid only as the first character, right after whitespace, a period, a comma
        /// or an open round bracket. After an open bracket it must be followed by a close bracket.
        /// Otherwise it must be followed by whitespace, a comma or the end of input. Example: "(*)"
        /// and "a.*, b" pass, "*x" fails.
        /// </summary>
        private bool IsSTARValid(string SQLDinner)
        {
            bool IsValid = true;

            if (SQLDinner.Length > 0)
            {
                //check to see if it starts with a star 
                if (SQLDinner[0].ToString() == "*")
                {
                    //Make sure that LastEater (Last valid eat while parsing) is a space, a period, a comma or a open round bracket
                    if (Utilities.LastEaten != null)
                    {
                        // This depends on Utilities.LastEaten, so the result changes with whatever
                        // was eaten before this call.
                        if (Utilities.LastEaten.GetType() != typeof(WhiteSpace))
                        {
                            if (Utilities.LastEaten.GetType() != typeof(Period))
                            {
                                if (Utilities.LastEaten.GetType() != typeof(Comma))
                                {
                                    if (Utilities.LastEaten.GetType() != typeof(OpenRoundBracket))
                                    {
                                        IsValid = false;
                                    }
                                }
                            }
                        }

                        //check SQLDinner next char for a valid ending (white space, comma, or end of stirng)

                        string MyString = SQLDinner;
                        //strip of first char then walk through ending possiblity
                        MyString = MyString.Substring(1);

                        // A star at the very end of the input needs no following token.
                        if (MyString != "")
                        {
                            if (Utilities.LastEaten.GetType() == typeof(OpenRoundBracket))
                            {
                                //* following an open round bracket must be followed by a close round bracket
                                var mc = new CloseRoundBracket();
                                if (mc.TryEat(MyString).AteSomething)
                                {
                                    //can be followed by a close round bracket if it follows an open round bracket
                                }
                                else
                                {
                                    IsValid = false;
                                }
                            }
                            else
                            {

                                // Either whitespace or a comma after the star is enough.
                                WhiteSpace ws = new WhiteSpace();
                                Comma co = new Comma();

                                EatResult er1 = ws.TryEat(MyString);
                                EatResult er2 = co.TryEat(MyString);

                                if ((!er1.AteSomething) && (!er2.AteSomething))
                                {
                                    //A star must be followed by a space or a comma. (Not Valid)
                                    IsValid = false;
                                }

                                ws = null; co = null;
                            }


                        }
                    }
                    else
                    {
                        // With nothing eaten yet, a leading star is rejected.
                        IsValid = false; //Until we think of a case where begin with a star is valid....
                    }
                }
                else
                {
                    IsValid = false;
                }

            }
            else
            {
                IsValid = false;
            }
            return IsValid;
        }

        public EatResult TryEat(string SQLDinner)
        {
            EatResult er = new EatResult();
            er.Eater = this;
            er.AteSomething = false;
            er.AtePortion = "";

            if (IsSTARValid(SQLDinner))
            {
                er.AteSomething = true;
                // Only the star is eaten; the character after it is left for the next eater.
                er.AtePortion = SQLDinner.Substring(0, 1);
            }

            AtePortion = er.AtePortion;
            AteResult = er;
            return er;
        }

        public EatResult AteResult { get; set; }

        public string AtePortion { get; set; }

        public override string ToString()
        {
            return "*";
        }

    }
}
