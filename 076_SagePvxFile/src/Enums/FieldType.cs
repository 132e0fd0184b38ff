/*
 * Two field kinds with implicit values: String is 0, Numeric is 1.
 */
using System;

namespace Sage.Pvx.File.Enums {
    public enum FieldType {
        String, 
        Numeric
    }
}
