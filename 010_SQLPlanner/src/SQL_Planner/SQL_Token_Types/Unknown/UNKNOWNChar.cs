using SQL_Planner.Interfaces;


namespace SQL_Planner.SQL_Token_Types.Unknown
{
    // Eats chars, one by one. This is a bit of a disaster recovery
    // for the tokenizer. If anything fails, this traps the char
    // so that we may attempt to move on.
    class UNKNOWNChar : ISQLEater
    {
        // Methods

        public EatResult TryEat(string SQLDinner)
        {
            EatResult retVal = new EatResult();

            retVal.Eater = this;
            retVal.AteSomething = true;
            //We only want to eat single chars from our SQLdiner, if it's too slow we may need to change
            //to eat X chars - but this would likely mean that we could match up unwanted sql to eat
            //if you wanted just a join tokenizer for example - therefore I've left this as it should
            //work with join tokenizing which is a little different
            retVal.AteSomething = true;
            // Always takes exactly one character, so the tokenizer can move past anything no other
            // reader accepts. This throws on an empty input.
            retVal.AtePortion = SQLDinner.Substring(0, 1);
            this.AtePortion = retVal.AtePortion;

            this.AteResult = retVal;
            return retVal;
        }

        // Properties

        public EatResult AteResult { get; set; }

        public string AtePortion { get; set; }
    }
}
