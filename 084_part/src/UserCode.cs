/*
 * Builds and previews a printable goods receipt for the row that was double-clicked. The handler
 * reads a data source name and an SQL template from two form controls. It fills the template's
 * placeholders with the receipt code and with a value returned by a named function, then runs the
 * query to get the detail rows. From those rows it numbers the invoice codes, counts the lines and
 * sums the quantity. It then adds four render tables to one print document in order (title block,
 * header strip, detail grid with a total row, signer footer), closes a form named 进度条 and opens
 * the preview.
 */
using System;
using System.Drawing;

using Foxtable;
using System.Collections.Generic;

using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using C1.C1Preview;


using DataTable = Foxtable.DataTable;
using Font = System.Drawing.Font;


/// <summary>
/// Holds the event handlers as static methods with no shared fields, and DoubleClick creates a new
/// print document on each call.
/// </summary>
public sealed class UserCode
{
		/// <summary>
		/// Double-click handler. The master row e.Row supplies cCode, dDate, cVenName and cWhName
		/// for the title and header, while the queried detail rows supply the grid and the footer.
		/// </summary>
		public static void DoubleClick(RowColEventArgs e)
		{
            string id;

            string deptId, cvenPass, cvenHeadPass;

            PrintDoc pdc;

            DataRow dr = default;


            int depct, countInt, sumint;

            // Maps each non-empty invoice code to its list number as a string, so detail rows can
            // print 发票1, 发票2 and so on instead of the full code.
            Dictionary<string, string> pbvCode = new Dictionary<string, string>();

            int index, count;

            //获取主表行
            var mr = e.Row;

            //获取入库单号
            id = Convert.ToString(mr["cCode"]);

            //定义活动文档

            RenderTable rttitle = new RenderTable();
            pdc = new PrintDoc();

          

                // Reads the Text of the control named 数据源 through late binding, so the control's
                // type is resolved at run time. This value is both passed to the query and printed
                // in the bordered box of the title block.
                var table = Convert.ToString(NewLateBinding.LateGet(e.Form.Controls["数据源"], null, "text",
                    new object[0], null, null, null));



                // The SQL text comes from the control named sql and must contain the *验收人保管人* and
                // *条件* placeholders, or the replacements below leave it unchanged.
                var SQL = Convert.ToString(NewLateBinding.LateGet(e.Form.Controls["sql"], null, "text",
                    new object[0], null, null, null));

                //填充入库单验收人保管人格式："*验收人保管人*"
                var shname =
                    Convert.ToString(OO_00oOO.Functions.Execute("用友入库单验收人保管人",
                        new object[] { table }));
                // The string returned by the named function call replaces its placeholder
                // verbatim. The next line then limits the query to this receipt, doubling single
                // quotes in the code so the value stays inside the SQL string literal.
                SQL = SQL.Replace("*验收人保管人*", shname);
                //替换查询条件
                SQL = SQL.Replace("*条件*", "rdrecord01.cCode = '" + id.Replace("'", "''") + "'");


                // The returned table holds the receipt's detail lines, and every later step
                // (invoice numbering, totals, grid rows and footer names) reads from it.
                DataTable stable = (DataTable)OO_00oOO.Functions.Execute("DataTableSQLSelect",
                    new object[] { table, SQL, false });

                //以下计算发票号
                count = stable.GetValues("cPBVCode").Count;
                cvenPass = "";
                depct = 1;
                pbvCode.Clear();

                // With exactly one invoice value, that value is printed as is and the detail rows
                // say 同上. The count includes empty values, so one code plus one empty value still
                // takes the numbered branch, and a count of zero leaves the text empty. For
                // example, the values A, empty, B give pbvCode A→1, B→2 and the text "1. A\r\n2.
                // B" after the trim below.
                if (count == 1)
                {
                    cvenPass = stable.GetComboListString("cPBVCode");
                }
                else
                {
                    foreach (string v in stable.GetValues("cPBVCode"))
                    {
                        if (!string.IsNullOrEmpty(v))
                        {
                            // Dictionary.Add throws on a key already present, so each non-empty
                            // code must occur only once in the list returned by GetValues.
                            pbvCode.Add(v, Convert.ToString(depct));
                            cvenPass = cvenPass + "\r\n" + Convert.ToString(depct) + ". " + v;
                            depct = depct + 1;
                        }
                    }
                }

                // Trim strips the leading line break that the loop puts before the first entry.
                cvenPass = cvenPass.Trim();


                countInt = stable.DataRows.Count; //单子行数
                // Conversions.ToInteger rounds the summed quantity, so the total prints as a whole
                // number while the detail rows print six decimals.
                sumint = Conversions.ToInteger(stable.Compute("sum(iQuantity)")); //总数量


                //----------------------以下填充供应商部分--------------
                rttitle = new RenderTable();

                rttitle.Rows.Count = 3; //3行,第一行显示供应商,顶部附加1cm，底部附加1cm
                rttitle.Cols.Count = 3; //3列，第一列显示供应商名称，第二列显示入库单
                //行高：第一行6cm
                rttitle.Rows[0].Height = 6;
                //附加空格：底部1厘米
                rttitle.Rows[0].Style.Spacing.Bottom = 1;
                //第二行0.5cm
                rttitle.Rows[1].Height = 0.5;
                //第三行4cm
                rttitle.Rows[2].Height = 4;
                //附加空格：底部1厘米
                rttitle.Style.Spacing.Bottom = 1;

                //声明渲染区域
                RenderArea area = new RenderArea();

                //声明渲染文本
                RenderText text = new RenderText();

                //对渲染区域赋值
                area = rttitle.Cells[0, 0].Area;

                //对渲染文本赋值
                text.Text = table;
                //设置渲染文本字体
                text.Style.Font = new Font("宋体", 10);

                //设置渲染文本框线
                text.Style.Borders.All = new LineDef();

                //设置文本的内边距
                text.Style.Padding.All = 1;

                //设置渲染区域宽度为“自动”
                text.Width = "Auto";


                //渲染文本添加至渲染区域的渲染对象集合
                area.Children.Add(text);
                //在第一行第二列添加标题
                rttitle.Cells[0, 1].Text = "入   库   单";
                //设置标题文本字体样式
                rttitle.Cells[0, 1].Style.Font = new Font("宋体", 16);
                //设置标题文本水平居中对齐
                rttitle.Cells[0, 1].Style.TextAlignHorz = AlignHorzEnum.Center;

                //设置第一单元格上框线
                rttitle.Cells[1, 1].Style.Borders.Top = new LineDef();
                //设置第一单元格下框线
                rttitle.Cells[1, 1].Style.Borders.Bottom = new LineDef();

                //获取入库单日期在第三行第二列填充
                rttitle.Cells[2, 1].Text =
                    Strings.Format(mr["dDate"], "yyyy年MM月dd日");
                //设置文本字体
                rttitle.Cells[2, 1].Style.Font = new Font("宋体", 12);
                //设置水平居中
                rttitle.Cells[2, 1].Style.TextAlignHorz = AlignHorzEnum.Center;

                //获取入库单号在第三行第三列填充
                rttitle.Cells[2, 2].Text =
                    "     入库单号: " + mr["cCode"];
                //设置文本字体
                rttitle.Cells[2, 2].Style.Font = new Font("宋体", 12);
                //设置水平居左
                rttitle.Cells[2, 2].Style.TextAlignHorz = AlignHorzEnum.Left;
                //渲染区域添加到活动文档
                pdc.Body.Children.Add(rttitle);

                #region ----------------以下填充供应商、入库仓、入库单号表头---------------

                // Second table: a single row of label and value pairs for supplier, invoice
                // numbers, warehouse and date, with all grid lines drawn.
                rttitle = new RenderTable();
                //设置渲染区域文本水平居中对齐
                rttitle.Style.TextAlignHorz = AlignHorzEnum.Center;
                //设置渲染区域文本垂直居中对齐
                rttitle.Style.TextAlignVert = AlignVertEnum.Center;


                //声明1行8列

                rttitle.Rows.Count = 1;
                rttitle.Cols.Count = 8;

                //第一行第一列文本设置为供应商名称
                rttitle.Cells[0, 0].Text = "供应商名称";
                //宽度设置14个字符宽
                rttitle.Cols[0].Width = 14;


                //第一行第二列显示供应商名称
                rttitle.Cells[0, 1].Text = Convert.ToString(mr["cVenName"]);

                rttitle.Cells[0, 2].Text = "发票号码";
                rttitle.Cols[2].Width = 20;
                //第一行第三列显示入库发票号
                rttitle.Cells[0, 3].Text = cvenPass;

                // A numbered list spans several lines, so it is left-aligned instead of using the
                // table's centered default.
                if (count > 1)
                {
                    rttitle.Cells[0, 3].Style.TextAlignHorz = AlignHorzEnum.Left;
                }

                //第一行第四列文本设置为验收仓库
                rttitle.Cells[0, 4].Text = "验收仓库";
                //宽度设置12个字符宽
                rttitle.Cols[4].Width = 12;

                //第一行第五列文本显示验收仓库
                rttitle.Cells[0, 5].Text = Convert.ToString(mr["cWhName"]);
                rttitle.Cols[5].Width = 14;

                //第一行第六列文本显示入库日期
                rttitle.Cells[0, 6].Text = "入库日期";
                rttitle.Cols[6].Width = 12;

                //第一行第六列显示入库单日期
                rttitle.Cells[0, 7].Text = Strings.Format(mr["dDate"], "yyyy-MM-dd");
                rttitle.Cols[7].Width = 20;
                //设置所有边框
                rttitle.Style.GridLines.All = new LineDef();

                //渲染区域添加到活动文档
                pdc.Body.Children.Add(rttitle);
                #endregion


            #region------------填充明细表-------------
            //生成渲染区域
            rttitle = new RenderTable();
                //设置渲染区域文本水平居中对齐
                rttitle.Style.TextAlignHorz = AlignHorzEnum.Center;
                //设置渲染区域文本垂直居中对齐
                rttitle.Style.TextAlignVert = AlignVertEnum.Center;

                //第一行为标题行，显示编号、名称、规格、单位、数量、发票号
                //获取单子行数
                if (countInt <= 10)
                {
                    //最少10行
                    rttitle.Rows.Count = 13;
                }
                else
                {
                    // Two header rows and one total row surround the data rows. With 10 or fewer
                    // lines the grid is padded to 13 rows, so 4 lines give 13 rows with rows 6 to
                    // 11 blank. Here 15 lines give 18 rows.
                    rttitle.Rows.Count = countInt + 3;
                }

                rttitle.Cols.Count = 7;
                rttitle.Style.GridLines.All = new LineDef();
                //添加表头行

                //第1行第1个单元格填充“编号”,宽度设置8个半角
                rttitle.Cells[0, 0].SpanRows = 2;
                // Every header cell except quantity spans rows 0 and 1. Quantity spans columns 4
                // and 5 in row 0, and row 1 holds its 应收 and 实收 sub-headers, so data starts at row
                // 2.
                rttitle.Cells[0, 0].Text = "编号";
                rttitle.Cols[0].Width = 8;
                //第1行第2个单元格填充“名称”
                rttitle.Cells[0, 1].SpanRows = 2;
                rttitle.Cells[0, 1].Text = "名称";
                //第1行第3个单元格填充“规格”
                rttitle.Cells[0, 2].SpanRows = 2;
                rttitle.Cells[0, 2].Text = "规格(批号)";

                //第1行第4个单元格填充“单位”,宽度设置8个半角
                rttitle.Cells[0, 3].SpanRows = 2;
                rttitle.Cells[0, 3].Text = "单位";
                rttitle.Cols[3].Width = 8;
                //第1行第5个单元格填充“数量”,合并2列
                rttitle.Cells[0, 4].SpanCols = 2;
                rttitle.Cells[0, 4].Text = "数量";
                //第2行第5个单元格填充“应收”
                rttitle.Cells[1, 4].Text = "应收";
                //第2行第6个单元格填充“实收”
                rttitle.Cells[1, 5].Text = "实收";
                rttitle.Cols[4].Width = 22;
                rttitle.Cols[5].Width = 22;


                //第1行第7个单元格填充“发票号”,宽度设置25个半角
                rttitle.Cells[0, 6].SpanRows = 2;
                rttitle.Cells[0, 6].Text = "发票号";
                rttitle.Cols[6].Width = 25;



                //填充行数据
                depct = stable.DataRows.Count; //记录行数
                // Row i of the query result goes to grid row 2 + i, below the two header rows.
                for (index = 0; index <= depct - 1; index = index + 1)
                {
                    //引用行
                    dr = stable.DataRows[index];

                    //第1列为条码号
                    string[] rowNo = ((string)dr["cbsysbarcode"]).Split('|');

                    // The barcode is split on "|" and only its last segment is shown; a value with
                    // no "|" prints whole, and a null value fails the split.
                    rttitle.Cells[2 + index, 0].Text = rowNo[rowNo.Length - 1];


                    //第2列为存货名称，存货规格，批号
                    rttitle.Cells[2 + index, 1].Text = Convert.ToString(dr["cInvName"]);

                    // An empty batch, compared as text, shows only the spec. Otherwise the spec
                    // and 批号: plus the batch go on two lines in the same cell.
                    if (Operators.ConditionalCompareObjectEqual(dr["cBatch"], "", true))
                    {
                        rttitle.Cells[2 + index, 2].Text = Convert.ToString(dr["cInvStd"]);
                    }
                    else
                    {
                        rttitle.Cells[2 + index, 2].Text = Convert.ToString(
                            Operators.ConcatenateObject(
                                Operators.ConcatenateObject(
                                    Operators.ConcatenateObject(dr["cInvStd"], "\r\n"),
                                    "批号:"), dr["cBatch"]));
                    }

                    //第3列为“计价单位”
                    rttitle.Cells[2 + index, 3].Text = Convert.ToString(dr["cComUnitName"]);
                    //第4列为“应收数量”
                    rttitle.Cells[2 + index, 4].Text =
                        Strings.Format(dr["iNQuantity"], "0.000000");
                    //第5列为“实收数量”
                    rttitle.Cells[2 + index, 5].Text =
                        Strings.Format(dr["iQuantity"], "0.000000");

                    // The invoice cell shows 同上 when there was a single invoice value, otherwise
                    // 发票 followed by the number from pbvCode. A code equal to the empty string is
                    // printed as it stands.
                    if (Operators.ConditionalCompareObjectNotEqual(dr["cPBVCode"], "",
                        true))
                    {

                        if (count == 1)
                        {
                            rttitle.Cells[2 + index, 6].Text = "同上";
                        }
                        else
                        {
                            // The key is the row's code converted to a string, which must match a
                            // key added in the numbering loop.
                            rttitle.Cells[2 + index, 6].Text = "发票" + pbvCode[Convert.ToString(dr["cPBVCode"])];
                        }

                    }
                    else
                    {
                        rttitle.Cells[2 + index, 6].Text = Convert.ToString(dr["cPBVCode"]);
                    }

                    // Auto height lets each data row take the height of its content, such as the
                    // two-line spec cells.
                    rttitle.Rows[2 + index].Height = "auto";
                }

                //添加表行合计
                //最少10行
                if (countInt <= 10)
                {
                    // The total row is always the last row: index 12 for the padded grid, countInt
                    // + 2 otherwise. It spans the first five columns, puts the rounded sum under
                    // 实收 and a dash under 发票号.
                    rttitle.Cells[12, 0].SpanCols = 5;
                    rttitle.Cells[12, 0].Text = "合计";
                    rttitle.Cells[12, 5].Text = Convert.ToString(sumint);
                    rttitle.Cells[12, 6].Text = "-";
                }
                else
                {
                    // For example, 15 lines put the total in row 17 of 18.
                    rttitle.Cells[countInt + 2, 0].SpanCols = 5;
                    rttitle.Cells[countInt + 2, 0].Text = "合计";
                    rttitle.Cells[countInt + 2, 5].Text = Convert.ToString(sumint);
                    rttitle.Cells[countInt + 2, 6].Text = "-";
                }

                //渲染区域添加到活动文档
                pdc.Body.Children.Add(rttitle);

                #endregion

                #region-------------------尾部-------------------

                // Footer: one row of three label and name pairs, with the label columns 16 wide
                // and the name columns left-aligned.
                rttitle = new RenderTable();
                //设置渲染区域顶部增加3空格
                rttitle.Style.Spacing.Top = 3;
                //设置渲染区域文本垂直居中
                rttitle.Style.TextAlignVert = AlignVertEnum.Center;

                //生成尾部
                deptId = Convert.ToString(dr["cDefine10"]); //保管人
                // dr still holds the last detail row read by the loop, so all three names come
                // from that row. cvenPass is reused here, since the invoice text was already
                // written into the header.
                cvenHeadPass = Convert.ToString(dr["cDefine11"]); //检验人
                cvenPass = Convert.ToString(dr["cHandler"]); //开票人

                rttitle.Rows.Count = 1;
                rttitle.Cols.Count = 6;


                rttitle.Cols[0].Width = 16;

                rttitle.Cols[2].Width = 16;

                rttitle.Cols[4].Width = 16;

                //Horizontal Alignment
                //Left = 0
                //Center = 1
                //Right = 2
                rttitle.Cols[1].Style.TextAlignHorz = AlignHorzEnum.Left;
                rttitle.Cols[3].Style.TextAlignHorz = AlignHorzEnum.Left;
                rttitle.Cols[5].Style.TextAlignHorz = AlignHorzEnum.Left;

                //添加底部
                //填充保管人
                rttitle.Cells[0, 0].Text = "保管人";
                //填充保管人姓名
                rttitle.Cells[0, 1].Text = deptId;
                //填充验收人
                rttitle.Cells[0, 2].Text = "验收人";
                //填充验收人姓名
                rttitle.Cells[0, 3].Text = cvenHeadPass;
                //填充审核人
                rttitle.Cells[0, 4].Text = "审核人";

                //填充审核人姓名
                rttitle.Cells[0, 5].Text = cvenPass;
                //渲染区域添加到活动文档
                pdc.Body.Children.Add(rttitle);

                #endregion


            // The form named 进度条 is closed before the preview is shown.
            OO_00oOO.Forms["进度条"].Close();


            //窗口显示或打印
            pdc.Preview();


        }
    
	

        /// <summary>
        /// Click handler with an empty body, so a single click does nothing.
        /// </summary>
        public static void Click(RowColEventArgs e)
		{
		}
}
