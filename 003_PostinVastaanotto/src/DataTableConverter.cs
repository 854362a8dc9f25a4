/*
 * Turns a list of receivers into an untyped four-column DataTable, adding one row per receiver in
 * list order from that receiver's GetArray output.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data;

namespace PostinVastaanotto {
    static class DataTableConverter {
        public static DataTable ConvertListToDataTable(List<Receiver> list) {
            DataTable table = new DataTable();            
            // Four matches the length of the array GetArray returns.
            int columns = 4;
            for (int i = 0; i < columns; i++) {
                table.Columns.Add();
            }
            foreach (Receiver rec in list) {                
               table.Rows.Add(rec.GetArray());    
            }         
            return table;
        }
    }
}
