/*
 * Extends the Visual Basic Computer class for this project's My namespace without adding any
 * members, so it exposes only what the base class provides.
 */
namespace LTV_Uninst.My {
    /// <summary>
    ///   My.Computer に便利なコードを追加するためのクラス。
    /// </summary>
    [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "10.0.0.0")]
    internal class MyComputer : global::Microsoft.VisualBasic.Devices.Computer {
        /// <summary>
        /// The parameterless constructor adds nothing beyond base construction.
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Never)]
        [global::System.Diagnostics.DebuggerHiddenAttribute()]
        public MyComputer() {
        }
    }
}
