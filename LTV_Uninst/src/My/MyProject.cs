namespace LTV_Uninst.My {
    /// <summary>
    ///   What Visual Basic's My gives a project: the application, the computer and the forms.
    /// </summary>
    internal static class MyProject {
        private static MyApplication m_Application;
        private static MyComputer m_Computer;
        private static readonly MyForms m_Forms = new MyForms();

        internal static MyApplication Application {
            get { return m_Application ?? (m_Application = new MyApplication()); }
        }

        internal static MyComputer Computer {
            get { return m_Computer ?? (m_Computer = new MyComputer()); }
        }

        internal static MyForms Forms {
            get { return m_Forms; }
        }

        internal sealed class MyForms {
            private frmUninst m_frmUninst;

            /// <summary>The form, made anew when there is none or it was disposed.</summary>
            public frmUninst frmUninst {
                get {
                    if (m_frmUninst == null || m_frmUninst.IsDisposed) {
                        m_frmUninst = new frmUninst();
                    }
                    return m_frmUninst;
                }
            }
        }
    }
}
