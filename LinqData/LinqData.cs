/*
 * Runs a caller-supplied LINQ expression over a DataTable by compiling it into C# source at
 * runtime. The expression is pasted into the body of a generated class, which the C# 3.5 CodeDom
 * compiler builds in memory. The method is then called through reflection to return the selected
 * rows. On compile errors the messages go to retMess and null is returned. On success retMess
 * receives a fixed status text.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.CodeDom;
using System.CodeDom.Compiler;
using System.Data;
using System.Data.Common;
using Microsoft.CSharp;
    public class LinqData
    {
        /// <summary>
        /// linqText must be a C# expression that can use the parameter name tblData. For example,
        /// tblData.AsEnumerable().Where(r =&gt; r.Field&lt;int&gt;("Id") &gt; 0) yields an
        /// EnumerableRowCollection&lt;DataRow&gt;, so the generated cast succeeds.
        /// </summary>
        public static EnumerableRowCollection<DataRow> GetLinqData
                                          (string linqText,
                                          DataTable tblData,
                                          string dllFileName,
                                          ref string retMess)
        {
            //クラスの作成
            Dictionary<string, string> dicPV = new Dictionary<string, string>();
            // Selecting the v3.5 compiler makes lambdas, var and the LINQ extension methods
            // available to the generated source.
            dicPV.Add("CompilerVersion", "v3.5");
            CodeDomProvider cs = new CSharpCodeProvider(dicPV);

            // コンパイルオプション
            CompilerParameters cParams = new CompilerParameters();
            cParams.GenerateExecutable = false;
            // The compiled assembly is loaded into the current process, which lets
            // result.CompiledAssembly be used directly below.
            cParams.GenerateInMemory = true; 
            cParams.TreatWarningsAsErrors = false;

            //参照アセンブリ
            cParams.ReferencedAssemblies.Add("System.dll");
            cParams.ReferencedAssemblies.Add("System.Data.dll");
            // System.Core supplies Enumerable, which the generated using System.Linq needs.
            cParams.ReferencedAssemblies.Add("System.Core.dll");
            cParams.ReferencedAssemblies.Add("System.Xml.dll");
            cParams.ReferencedAssemblies.Add("System.Xml.Linq.dll");
            cParams.ReferencedAssemblies.Add("System.Deployment.dll");
            cParams.ReferencedAssemblies.Add("System.Drawing.dll");
            cParams.ReferencedAssemblies.Add("System.Windows.Forms.dll");
            cParams.ReferencedAssemblies.Add("System.Core.dll");
            cParams.ReferencedAssemblies.Add("System.Xml.Linq.dll");
            // DataSetExtensions supplies AsEnumerable and Field<T>, and it defines
            // EnumerableRowCollection itself, so the generated cast cannot compile without it.
            cParams.ReferencedAssemblies.Add("System.Data.DataSetExtensions.dll");
            cParams.ReferencedAssemblies.Add("Microsoft.VisualBasic.dll");
            cParams.ReferencedAssemblies.Add("mscorlib.dll");

            // 「出力アセンブリ名」を指定する
            cParams.OutputAssembly = dllFileName;

            // コンパイルさせるC#のソース
            string src =
                  "using System.Linq;" + System.Environment.NewLine +
                  "using System.Xml.Linq;" + System.Environment.NewLine +
                  "using System;" + System.Environment.NewLine +
                  "using System.IO;" + System.Environment.NewLine +
                  "using System.Text;" + System.Environment.NewLine +
                  "using System.CodeDom;" + System.Environment.NewLine +
                  "using System.CodeDom.Compiler;" + System.Environment.NewLine +
                  "using System.Data;" + System.Environment.NewLine +
                  "using System.Data.Common;" + System.Environment.NewLine +
                  "using Microsoft.CSharp;" + System.Environment.NewLine +
                  "namespace domSpace {" + System.Environment.NewLine +
                  "    public class domClass" + System.Environment.NewLine +
                  "    {" + System.Environment.NewLine +
                  "        public System.Data.EnumerableRowCollection <System.Data.DataRow> domFunc (System.Data.DataTable tblData, System.String errMess) " + System.Environment.NewLine +
                  "        {" + System.Environment.NewLine +
                  "            var vData = " + linqText + ";"
                  + System.Environment.NewLine +
                  "            EnumerableRowCollection<System.Data.DataRow> qData = (EnumerableRowCollection<System.Data.DataRow>)vData ;"
                  + System.Environment.NewLine +
                  "            return qData;" + System.Environment.NewLine +
                  "        }" + System.Environment.NewLine +
                  "    }" + System.Environment.NewLine +
                  "}" + System.Environment.NewLine;

            //実行時のエラーメッセージ
            string mess = "";

            // ソースをコンパイル
            CompilerResults result = cs.CompileAssemblyFromSource(cParams, src);
            // If any error exists, nothing is loaded or run. Warnings alone do not stop execution,
            // since TreatWarningsAsErrors is false.
            if (result.Errors.HasErrors)
            {
                //エラー時
                foreach (var err in result.Errors)
                {
                    // Each error is appended on its own line, so retMess lists every compiler
                    // error together.
                    mess += err.ToString() + Environment.NewLine;
                    Console.WriteLine(err.ToString());
                }
                retMess = mess;
                return null;
            }

            //実行メッセージ
            mess = "生成クラスのメソッドを実行します。";

            //コンパイルしたライブラリから、domClassクラス
            //をロードしてインスタンスを作成
            Assembly assem = result.CompiledAssembly;
            // This name must match the namespace and class written into src, otherwise type is
            // null.
            Type type = assem.GetType("domSpace.domClass");
            Object obj = Activator.CreateInstance(type);

            //メソッドの作成
            MethodInfo method = type.GetMethod("domFunc");
            // Exceptions thrown inside domFunc, such as an invalid cast when the expression yields
            // another type, surface as TargetInvocationException.
            object vobj = method.Invoke(obj,
                            BindingFlags.InvokeMethod,
                            null,
                            new object[] { tblData, mess },
                            System.Globalization.CultureInfo.CurrentCulture);

            // errMess is passed by value, so the generated code cannot change this text. retMess
            // always gets the fixed message set before the call.
            retMess = mess;
            // Query operators are deferred, so the rows are read from tblData only when the caller
            // enumerates this result.
            return (EnumerableRowCollection<DataRow>)vobj;
        }
    }
