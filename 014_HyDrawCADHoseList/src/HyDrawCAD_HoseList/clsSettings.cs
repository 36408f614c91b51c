using System;
using System.CodeDom.Compiler;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.Runtime.CompilerServices;
using System.Xml.Serialization;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using HyDrawCAD2021_Utility.Settings;

namespace HyDrawCAD_HoseList
{

    [GeneratedCode("xsd", "2.0.50727.42")]
    [Serializable()]
    [DebuggerStepThrough()]
    [DesignerCategory("code")]
    [XmlType(AnonymousType = true)]
    [XmlRoot(Namespace = "", IsNullable = false)]
    public class ListSettings
    {

        private Lists itemsField;

        [XmlElement("Lists", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public Lists Lists
        {
            get
            {
                return this.itemsField;
            }
            set
            {
                this.itemsField = value;
            }
        }

        public ListSettings()
        {
            itemsField = new Lists();
        }

    }

    [GeneratedCode("xsd", "2.0.50727.42")]
    [Serializable]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [XmlType(AnonymousType = true)]
    public class Lists
    {

        private ListFormats[] itemsLists;

        public Lists()
        {
        }

        [XmlElement("List", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public ListFormats[] Formats
        {
            get
            {
                return this.itemsLists;
            }
            set
            {
                this.itemsLists = value;
            }
        }

        [IndexerName("Formats")]
        [XmlAttribute()]
        public ListFormats this[string oListName]
        {
            get
            {
                ListFormats returnVal = default;
                int loopTo = this.itemsLists.Length - 1;
                for (int i = 0; i <= loopTo; i++)
                {
                    if (Operators.CompareString(this.itemsLists[i].ListName.ToUpperInvariant(), oListName.ToUpperInvariant(), false) == 0)
                    {
                        return this.itemsLists[i];
                    }
                }

                return returnVal;
            }

            set
            {
                int loopTo = this.itemsLists.Length - 1;
                for (int i = 0; i <= loopTo; i++)
                {
                    if (Operators.CompareString(this.itemsLists[i].ListName.ToUpperInvariant(), oListName.ToUpperInvariant(), false) == 0)
                    {
                        this.itemsLists[i] = value;
                    }
                }
            }
        }

        internal void AddFormats(ListFormats Format)
        {
            if (this.itemsLists == null)
            {
                this.itemsLists = (ListFormats[])Utils.CopyArray(this.itemsLists, new ListFormats[1]);
                this.itemsLists[0] = Format;
            }
            else
            {
                this.itemsLists = (ListFormats[])Utils.CopyArray(this.itemsLists, new ListFormats[this.itemsLists.Length + 1]);
                this.itemsLists[this.itemsLists.Length - 1] = Format;
            }
        }

    }

    [GeneratedCode("xsd", "2.0.50727.42")]
    [Serializable()]
    [DebuggerStepThrough()]
    [DesignerCategory("code")]
    [XmlType(AnonymousType = true)]
    public class ListFormats
    {
        private Formats[] formatField;


        public ListFormats()
        {
        }

        [XmlElement("Format", Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public Formats[] Format
        {
            get
            {
                return this.formatField;
            }
            set
            {
                this.formatField = value;
            }
        }
        private string mvarDefaultFormat;

        [XmlAttribute("DefaultFormat")]
        public string DefaultFormat
        {
            get
            {
                return mvarDefaultFormat;
            }
            set
            {
                mvarDefaultFormat = value;
            }
        }
        private string mvarLists;

        [XmlAttribute("ListName")]
        public string ListName
        {
            get
            {
                return mvarLists;
            }
            set
            {
                mvarLists = value;
            }
        }

        internal void AddFormat(Formats Format)
        {
            if (this.formatField == null)
            {
                this.formatField = (Formats[])Utils.CopyArray(this.formatField, new Formats[1]);
                this.formatField[0] = Format;
                this.mvarDefaultFormat = Format.Name;
            }
            else
            {
                this.formatField = (Formats[])Utils.CopyArray(this.formatField, new Formats[this.formatField.Length + 1]);
                this.formatField[this.formatField.Length - 1] = Format;
            }
        }

    }

    [GeneratedCode("xsd", "2.0.50727.42")]
    [Serializable()]
    [XmlType(AnonymousType = true)]
    public class Formats
    {

        private Columns[] columnsField;

        private string nameField;
        private bool mvrHeaderunit;
        private string mvrTextSizeInch;
        private string mvrTextSizeMM;
        private string mvrHeading;
        private bool mvrAscending;
        private string mvrTemplatepath;
        private string mvrStartRow;
        private string mvrStartColumn;
        private bool mvrUpperCase;

        [XmlArrayItem("Column", typeof(Columns), Form = System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable = false)]
        [XmlArray(Form = System.Xml.Schema.XmlSchemaForm.Unqualified)]
        public Columns[] Columns
        {
            get
            {
                return this.columnsField;
            }
            set
            {
                this.columnsField = value;
            }
        }

        [XmlAttribute()]
        public string Name
        {
            get
            {
                return this.nameField;
            }
            set
            {
                this.nameField = value;
            }
        }


        [XmlAttribute("HeaderUnit")]
        public bool HeaderUnit
        {
            get
            {
                return mvrHeaderunit;
            }
            set
            {
                mvrHeaderunit = value;
            }
        }
        [XmlAttribute("UpperCase")]
        public bool UpperCase
        {
            get
            {
                return mvrUpperCase;
            }
            set
            {
                mvrUpperCase = value;
            }
        }

        [XmlAttribute("TextSizeInch")]
        public string TextSizeInch
        {
            get
            {
                return mvrTextSizeInch;
            }
            set
            {
                mvrTextSizeInch = value;
            }
        }

        [XmlAttribute("TextSizeMM")]
        public string TextSizeMM
        {
            get
            {
                return mvrTextSizeMM;
            }
            set
            {
                mvrTextSizeMM = value;
            }
        }
        [XmlAttribute("Heading")]
        public string Heading
        {
            get
            {
                return mvrHeading;
            }
            set
            {
                mvrHeading = value;
            }
        }
        [XmlAttribute("Ascending")]
        public bool Ascending
        {
            get
            {
                return mvrAscending;
            }
            set
            {
                mvrAscending = value;
            }
        }
        [XmlAttribute("TemplatePath")]
        public string TemplatePath
        {
            get
            {
                return mvrTemplatepath;
            }
            set
            {
                mvrTemplatepath = value;
            }
        }
        [XmlAttribute("StartRow")]
        public string StartRow
        {
            get
            {
                return mvrStartRow;
            }
            set
            {
                mvrStartRow = value;
            }
        }
        [XmlAttribute("StartColumn")]
        public string StartColumn
        {
            get
            {
                return mvrStartColumn;
            }
            set
            {
                mvrStartColumn = value;
            }
        }

        public void AddColumn(Columns oCol)
        {
            int l = this.columnsField.Length;
            this.columnsField = (Columns[])Utils.CopyArray(this.columnsField, new Columns[this.columnsField.Length + 1]);
            this.columnsField[l] = oCol;
        }

        public void RemoveColumn(int quantityIndex)
        {
            int l = this.columnsField.Length;
            int loopTo = this.columnsField.Length - 2;
            for (int i = quantityIndex; i <= loopTo; i++)
            {
                this.columnsField[i] = this.columnsField[i + 1];
            }

            this.columnsField = (Columns[])Utils.CopyArray(this.columnsField, new Columns[this.columnsField.Length - 2 + 1]);
        }
    }

    [GeneratedCode("xsd", "2.0.50727.42")]
    [Serializable()]
    [DebuggerStepThrough()]
    [DesignerCategory("code")]
    [XmlType(AnonymousType = true)]
    public class Columns
    {
        private string mvrItemID;
        private string mvrQuan;
        private string mvrname;
        private string mvrInternalName;
        private string mvrcolAlignment;
        private bool mvarIsDesignProperty;
        public Columns()
        {
            mvarIsDesignProperty = false;
        }


        [XmlAttribute()]
        public bool IsDesignProperty
        {
            get
            {
                return mvarIsDesignProperty;
            }
            set
            {
                mvarIsDesignProperty = value;
            }
        }
        [XmlAttribute()]
        public string Name
        {
            get
            {
                return this.mvrname;
            }
            set
            {
                this.mvrname = value;
            }
        }

        [XmlAttribute()]
        public string InternalName
        {
            get
            {
                return this.mvrInternalName;
            }
            set
            {
                this.mvrInternalName = value;
            }
        }

        [XmlAttribute()]
        public string ColAlignment
        {
            get
            {
                return this.mvrcolAlignment;
            }
            set
            {
                this.mvrcolAlignment = value;
            }
        }

        public string IntColAlignment
        {
            get
            {
                var info = new CultureInfo("en-US");
                if (Operators.CompareString(this.mvrcolAlignment.ToUpper(info), "LEFT", false) == 0)
                {
                    return Conversions.ToString(0);
                }

                if (Operators.CompareString(this.mvrcolAlignment.ToUpper(info), "CENTER", false) == 0)
                {
                    return Conversions.ToString(1);
                }

                if (Operators.CompareString(this.mvrcolAlignment.ToUpper(info), "RIGHT", false) == 0)
                {
                    return Conversions.ToString(2);
                }

                return Conversions.ToString(0);
            }
        }

        private double mvrcolWidthIN;

        [XmlAttribute()]
        public double ColWidthIN
        {
            get
            {
                return mvrcolWidthIN;
            }
            set
            {
                mvrcolWidthIN = value;
            }
        }

        private double mvrcolWidthMM;

        [XmlAttribute()]
        public double ColWidthMM
        {
            get
            {
                return mvrcolWidthMM;
            }
            set
            {
                mvrcolWidthMM = value;
            }
        }

        /// <summary>
        /// Get the Width of the Column as per hte current unit.
        /// </summary>
        /// <param name="CurrentUnit">Current Unit of the Drawing, INCH or MM</param>
        /// <returns>Width of the Column.</returns>
        /// <remarks>Default Values: INCH/1.5IN, MM/40MM</remarks>
        public double GetWidthinCurrentUnit(EnumUnitType CurrentUnit)
        {
            if (CurrentUnit == EnumUnitType.INCH)
            {
                if (this.mvrcolWidthIN > 0)
                {
                    return this.mvrcolWidthIN;
                }
                else if (this.mvrcolWidthMM > 0)
                {
                    return Math.Round (this.mvrcolWidthMM / 25.4, 2);
                }
                else
                {
                    return 1.5;
                }
            }
            else
            {
                if (this.mvrcolWidthMM > 0)
                {
                    return this.mvrcolWidthMM;
                }
                else if (this.mvrcolWidthIN > 0)
                {
                    return Math.Round(this.mvrcolWidthIN * 25.4, 1);
                }
                else
                {
                    return 40;
                }
            }
        }

        public double SetWidthInCurrentUnit(EnumUnitType CurrentUnit, double Value)
        {
            if (CurrentUnit == EnumUnitType.INCH)
            {
                this.mvrcolWidthIN = Value;
            }
            else
            {
                try
                {
                    if (Operators.CompareString((Value.ToString()), "", false) == 0)
                    {
                        this.mvrcolWidthMM = 25.4;
                    }
                    else
                    {
                        this.mvrcolWidthMM = Value;
                    }
                }
                catch (Exception ex)
                {
                }
            }

            return 0;
        }
    }
}
