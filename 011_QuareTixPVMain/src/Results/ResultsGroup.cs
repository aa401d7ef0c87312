/*
 * Groups calculation results under one resource-keyed name: a main grid table plus lists of
 * diagrams and further tables. The nested ResultsTable extends DataTable, and its helper methods
 * record the positions of header rows, footer rows and numeric columns in plain index lists as
 * each is added. These indices are fixed at the moment of adding, so they only match the table
 * while rows and columns keep their order.
 */
using System;
using System.Collections.Generic;
using System.Data;
using QuareTix.PV.Main.GUI;
using QuareTix.PV.Main.Properties;

namespace QuareTix.PV.Main.Results {
    public class ResultsGroup {
        #region Member Variables
        private readonly string mName;
        private List<Diagramm> mDiagramme;
        private List<ResultsTable> mTables;
        private ResultsTable mGrid;
        #endregion

        #region Creation and Disposal
        public ResultsGroup( string name, ResultsTable grid, List<Diagramm> diagramme = null, List<ResultsTable> tables = null ) {
            mName = name;
            Grid = grid;
            // A null list argument becomes an empty list, so a freshly built group never exposes
            // null Diagramme or Tables.
            Diagramme = diagramme ?? new List<Diagramm>();
            Tables = tables ?? new List<ResultsTable>();
        }
        #endregion

        #region Public Methods
        public List<Diagramm> Diagramme {
            get { return mDiagramme; }
            set { mDiagramme = value; }
        }

        public List<ResultsTable> Tables {
            get { return mTables; }
            set { mTables = value; }
        }

        public ResultsTable Grid {
            get { return mGrid; }
            set { mGrid = value; }
        }

        public string Name {
            get { 
                // mName is a resource key rather than display text; the text comes from
                // Resources.Culture, and ResourceManager.GetString returns null when the key is
                // absent.
                return Resources.ResourceManager.GetString( mName, Resources.Culture );
            }
        }
        #endregion
        #region ResultsTable
        /// <summary>
        /// Maps a cell's string value to an int; the constructors install a default that returns 0.
        /// </summary>
        public delegate int GetPositiveNegativeDelegate( string stringValue );

        public class ResultsTable : DataTable {
            public List<ResultsTable> Tables;
            public List<int> Headers, Footer, NumericColumns, FillWeights;
            public GetPositiveNegativeDelegate GetPositiveNegative;

            public ResultsTable( string rsCashFlowTabelle )
                : base( rsCashFlowTabelle ) {
                Tables = new List<ResultsTable>();
                Headers = new List<int>();
                Footer = new List<int>();
                NumericColumns = new List<int>();
                FillWeights = new List<int>();
                // The default delegate returns 0 for any input, so callers can invoke
                // GetPositiveNegative without a null check.
                GetPositiveNegative = delegate( string a ) { return 0;};
            }

            public ResultsTable() {
                Tables = new List<ResultsTable>();
                Headers = new List<int>();
                Footer = new List<int>();
                NumericColumns = new List<int>();
                FillWeights = new List<int>();
                GetPositiveNegative = delegate( string a ) { return 0;};
            }

            public void AddNumericColumn( string columnName, Type dataType ) {
                Columns.Add( columnName, dataType );
                // The new column is last, so its index is Count - 1: adding a third column records
                // 2.
                NumericColumns.Add( Columns.Count - 1 );
            }

            public void AddHeaderRow( DataRow row ) {
                Rows.Add( row );
                // Records the row's index, e.g. 0 for the first row added.
                Headers.Add( Rows.Count - 1 );
            }

            public void AddHeaderRow( params object[] row ) {
                Rows.Add( row );
                Headers.Add( Rows.Count - 1 );
            }

            public void AddRow( string z1, string z2, string z3 ) {
                // A row whose second value is null or empty is skipped without any signal.
                if ( string.IsNullOrEmpty( z2 ) ) return;
                Rows.Add( new object[] { z1, z2, z3 } );
            }

            public void AddRow( string z1, string z2, string z3, string z4 ) {
                if ( string.IsNullOrEmpty( z2 ) ) return;
                Rows.Add( new object[] { z1, z2, z3, z4 } );
            }

            public void AddFooterRow( params object[] row ) {
                Rows.Add( row );
                // Stores the footer's index exactly as the header helpers do.
                Footer.Add( Rows.Count - 1 );
            }
        }
        #endregion
    }
}
