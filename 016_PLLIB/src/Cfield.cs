/*
 * Describes one field: its name, alias, TType and length, how it is edited, its value, an advanced
 * flag, and combo ID and description arrays.
 */
using System;

namespace PLLIB
{
	public class Cfield
	{
        public string Name;
        public string Alias;
        public int TType;
        public int Length;
        public enumEditMethod EditMethod;
        public Object Value;
        public Boolean Advanced;
        public Object ComboIDArray;
        public Object ComboDescArray;
    }
}
