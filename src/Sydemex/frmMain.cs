/*
 * Runs a multi-screen wizard inside one fixed-size window. Every screen is a child control that is
 * created once and added to this form. ShowForm moves a shared step counter by the amount its
 * caller passes and shows the screen mapped to the new step. There are two step-to-screen
 * mappings, and each call picks one by whether its order argument equals frmStep.ORDER_HERMITCRAB;
 * stepping past either end exits the application. A second counter numbers the screens the user
 * has visited and is written into the window title, and each screen's moveCursor flag decides
 * whether the mouse pointer is moved onto the window after that screen is shown.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Sydemex
{
    public partial class frmMain : Form
    {
        /// <summary>
        /// Each screen field is created once in the constructor and kept for the life of the
        /// window; ShowForm calls Show on one of them per step, and InitializeForms resets most of
        /// them.
        /// </summary>
        private frmStart m_frmStart;                    // スタート画面
        private frmRadioButtons m_frmOrder;             // 発注方法（SIMなし、いいえ、はい）
        private frmTextBox m_frmManufacture;            // SIM ManufacturerName
        private frmTextBox m_frmProductName;            // SIM ProductName
        private frmRadioButtons m_frmFigures;           // SIMの内容（10桁、14桁）
        private frmRadioButtons m_frmHardware;          // 製造施設（Newland、ZYCO）
        private frmRadioButtons m_frmTool;              // ホスト確認（Newland、AT5501、AT5541、CS420）
        private frmTextBox m_frmNotes;                  // 発行番号（通し番号、発注書、発行番号登録用）
        private frmConditions m_frmConditions;          // 開始番号、玉数（終了番号は、開始番号＋玉数－１で求める）
        private frmExecuting1 m_frmExecuting1;          // シリアル番号の生成（新規登録のみ）
        private frmFinish m_frmFinish;                  // シリアル番号の生成完了（新規登録のみ）

        /// <summary>
        /// The next five screens are shown only on the ORDER_HERMITCRAB path of ShowForm, while
        /// m_frmHardware, m_frmTool, m_frmNotes and m_frmExecuting1 above are shown only on the
        /// other path.
        /// </summary>
        private frmRadioButtons m_frmHisPurpose;        // 目的種別（テスト、消費者）
        private frmTextBox m_frmMagicCode;              // 認証コード（試験用・実使用で種別が変わるとき）
        private frmTextBox m_frmProductkey;             // プロダクトキー（実使用の場合のみ）
        private frmTextBox m_frmSource;                 // データ元号機識別番号（実使用の場合のみ）
        private frmExecuting2 m_frmExecuting2;          // ライセンスデータの生成（実使用の場合のみ）

        // ステップ
        private const int STEP_START = 0 ;
        /// <summary>
        /// Each STEP value is matched against stepCount in ShowForm. The general path uses STEP_1
        /// to STEP_11 and the ORDER_HERMITCRAB path uses STEP_1 to STEP_12; any other count,
        /// including 0 after stepping back from the start screen, falls to the default case and
        /// exits.
        /// </summary>
        private const int STEP_1 = 1 ;
        private const int STEP_2 = 2 ;
        private const int STEP_3 = 3 ;
        private const int STEP_4 = 4 ;
        private const int STEP_5 = 5 ;
        private const int STEP_6 = 6 ;
        private const int STEP_7 = 7 ;
        private const int STEP_8 = 8 ;
        private const int STEP_9 = 9 ;
        private const int STEP_10 = 10 ;
        private const int STEP_11 = 11 ;
        private const int STEP_12 = 12 ;
        private const int STEP_13 = 13 ;
        /// <summary>
        /// Matches no case label; ShowForm writes it into stepCount on exit so that the title and
        /// cursor block after the switch is skipped.
        /// </summary>
        private const int STEP_END = 1000 ;             // 処理終了

        /// <summary>
        /// Shared by both mappings and changed only by adding Number in ShowForm, so a Number of 2
        /// moves it two steps at once.
        /// </summary>
        private int stepCount;                          // ステップカウント ユーザが入力した条件の数
        /// <summary>
        /// Moves by exactly one per ShowForm call whatever the size of Number, so it can trail
        /// stepCount: on the ORDER_HERMITCRAB path, a jump from step 5 with Number 2 gives
        /// stepCount 7 but count 6.
        /// </summary>
        private int count;                              // 画面表示用カウント ユーザがいま見ている画面の番号

        /// <summary>
        /// Builds every screen before any is shown and adds all of them to this form's Controls;
        /// the constant passed to frmRadioButtons or frmTextBox is the only thing that differs
        /// between instances of the same screen type.
        /// </summary>
        public frmMain()
        {
            InitializeComponent();
            
            m_frmStart = new frmStart();                // スタート画面

            m_frmOrder = new frmRadioButtons(frmRadioButtons.ORDER);
            m_frmManufacture = new frmTextBox(frmTextBox.MANUFACTURE);
            m_frmProductName = new frmTextBox(frmTextBox.PRODUCTNAME);
            m_frmFigures = new frmRadioButtons(frmRadioButtons.FIGURES);

			m_frmHardware = new frmRadioButtons(frmRadioButtons.HARDWARE);     //製造施設→ハードウェア
            m_frmTool = new frmRadioButtons(frmRadioButtons.TOOL);
            m_frmNotes = new frmTextBox(frmTextBox.NOTES);             // 発行番号（通し番号、発注書、発行番号　）
            m_frmConditions = new frmConditions();      // 開始番号、玉数（終了番号は、開始番号＋玉数－１で求める）
            // Unlike the other screens, this one comes from Program.CreateExcuting1Form instead of
            // a constructor call, so that method decides what is built.
            m_frmExecuting1 = Program.CreateExcuting1Form();       // シリアル番号の生成（新規登録のみ）
            m_frmFinish = new frmFinish();              // シリアル番号の生成完了（新規登録のみ）

            m_frmHisPurpose = new frmRadioButtons(frmRadioButtons.HIS_PURPOSE);   // 目的種別（テスト、消費者）
            m_frmMagicCode = new frmTextBox(frmTextBox.MAGICCODE);         // 認証コード（試験用）
            m_frmProductkey = new frmTextBox(frmTextBox.PRODUCTKEY);        // プロダクトキー（実使用の場合のみ）
            m_frmSource = new frmTextBox(frmTextBox.SOURCE);            // データ元号機識別番号（実使用の場合のみ）
            m_frmExecuting2 = new frmExecuting2();      // ライセンスデータの生成（実使用の場合のみ）

            // コントロールを追加
            this.Controls.Add(m_frmStart);
            // Together with the Add just above, these calls place every screen in this form's
            // Controls. In Windows Forms a control added earlier sits higher in the z-order, so
            // where screens overlap, the earlier ones are drawn in front.
            this.Controls.Add(m_frmOrder);
            this.Controls.Add(m_frmManufacture);
            this.Controls.Add(m_frmProductName);
            this.Controls.Add(m_frmFigures);

            this.Controls.Add(m_frmHardware);
            this.Controls.Add(m_frmTool);
            this.Controls.Add(m_frmNotes);
            this.Controls.Add(m_frmConditions);
            this.Controls.Add(m_frmExecuting1);
            this.Controls.Add(m_frmFinish);

            this.Controls.Add(m_frmHisPurpose);
            this.Controls.Add(m_frmMagicCode);
            this.Controls.Add(m_frmProductkey);
            this.Controls.Add(m_frmSource);
            this.Controls.Add(m_frmExecuting2);

            // State
            stepCount = count = 0;
        }

        /// <summary>
        /// On load stepCount goes from 0 to 1 and count goes to 1, so the start screen appears as
        /// screen 1. Step 1 maps to m_frmStart on both paths, so the order of -1 does not change
        /// which screen appears.
        /// </summary>
        private void frmMain_Load(object sender, EventArgs e)
        {
            // スタート画面を表示
            ShowForm(-1, 1);
        }

        /// <summary>
        /// Resets the screens, passing order to those whose InitializeForm accepts it; m_frmStart
        /// and m_frmOrder are left as they are, and stepCount and count are not touched.
        /// </summary>
        public void InitializeForms(int order)
        {
            // 各画面を初期化
            m_frmManufacture.InitializeForm(order);
            m_frmProductName.InitializeForm(order);
            m_frmFigures.InitializeForm(order);

            m_frmHardware.InitializeForm(order);
            m_frmTool.InitializeForm();
            m_frmNotes.InitializeForm();
            m_frmConditions.InitializeForm(order);
            m_frmExecuting1.InitializeForm();
            m_frmFinish.InitializeForm(order);

            m_frmHisPurpose.InitializeForm();
            m_frmMagicCode.InitializeForm();
            m_frmProductkey.InitializeForm();
            m_frmSource.InitializeForm();
            m_frmExecuting2.InitializeForm();
        }
        
        // 通常画面表示モード
        public void ShowForm(int order, int Number)
        {
            // Stays false on the exit path, so the cursor moves only when a screen was shown and
            // that screen asks for it.
            bool isMoveCursor = false;

            // ステップカウンタ
            stepCount = stepCount + Number;

            // 専用モード
            if (order == frmStep.ORDER_HERMITCRAB)
            {
                // ステップ
                switch(stepCount)
                {
                    // ORDER_HERMITCRAB path: after the four shared opening screens it shows
                    // m_frmHisPurpose, m_frmMagicCode, m_frmFigures, m_frmProductkey and
                    // m_frmSource, then m_frmConditions, m_frmExecuting2, and m_frmFinish at step
                    // 12.
                    case STEP_1:
                        {
                            m_frmStart.Show();
                            isMoveCursor = m_frmStart.moveCursor;
                            break;
                        }
                    case STEP_2:
                        {
                            m_frmOrder.Show();
                            isMoveCursor = m_frmOrder.moveCursor;
                            break;
                        }
                    case STEP_3:
                        {
                            m_frmManufacture.Show();
                            isMoveCursor = m_frmManufacture.moveCursor;
                            break;
                        }
                    case STEP_4:
                        {
                            m_frmProductName.Show();
                            isMoveCursor = m_frmProductName.moveCursor;
                            break;
                        }
                    case STEP_5:
                        {
                            m_frmHisPurpose.Show();
                            isMoveCursor = m_frmHisPurpose.moveCursor;
                            break;
                        }
                    case STEP_6:
                        {
                            m_frmMagicCode.Show();
                            isMoveCursor = m_frmMagicCode.moveCursor;
                            break;
                        }
                    case STEP_7:
                        {
                            // Arriving here with Number of 2 means step 6 was passed over (5 + 2 =
                            // 7). reverse is set to -2 in that case and -1 after step 6, so it
                            // matches the size of the jump that led here; coming back from step 8
                            // keeps it.
                            if (Number == 2)
                            {
                                m_frmFigures.reverse = -2;
                            }
                            else if (Number == 1)
                            {
                                m_frmFigures.reverse = -1;
                            }
                            m_frmFigures.Show();
                            isMoveCursor = m_frmFigures.moveCursor;
                            break;
                        }
                    case STEP_8:
                        {
                            m_frmProductkey.Show();
                            isMoveCursor = m_frmProductkey.moveCursor;
                            break;
                        }
                    case STEP_9:
                        {
                            m_frmSource.Show();
                            isMoveCursor = m_frmSource.moveCursor;
                            break;
                        }
                    case STEP_10:
                        {
                            m_frmConditions.Show();
                            isMoveCursor = m_frmConditions.moveCursor;
                            break;
                        }
                    case STEP_11:
                        {
                            m_frmExecuting2.Show();
                            isMoveCursor = m_frmExecuting2.moveCursor;
                            break;
                        }
                    case STEP_12:
                        {
                            m_frmFinish.Show();
                            isMoveCursor = m_frmFinish.moveCursor;
                            break;
                        }
                    // Reached when stepCount leaves the range 1 to 12, for example Number -1 from
                    // step 1 (1 - 1 = 0) or Number 1 from step 12 (12 + 1 = 13).
                    default:
                        {
                            stepCount = STEP_END;
                            Application.Exit();
                            break;
                        }
                }
            }
            // 一般
            else
            {
                // ステップ
                switch (stepCount)
                {
                    // General path: it uses the same first four screens, then m_frmFigures at step
                    // 5, followed by m_frmHardware, m_frmTool, m_frmNotes, m_frmConditions,
                    // m_frmExecuting1, and m_frmFinish at step 11.
                    case STEP_1:
                        {
                            m_frmStart.Show();
                            isMoveCursor = m_frmStart.moveCursor;
                            break;
                        }
                    case STEP_2:
                        {
                            m_frmOrder.Show();
                            isMoveCursor = m_frmOrder.moveCursor;
                            break;
                        }
					case STEP_3:
                        {
                            m_frmManufacture.Show();
                            isMoveCursor = m_frmManufacture.moveCursor;
                            break;
                        }
					case STEP_4:
                        {
                            m_frmProductName.Show();
                            isMoveCursor = m_frmProductName.moveCursor;
                            break;
                        }
					case STEP_5:
                        {
                            m_frmFigures.Show();
                            isMoveCursor = m_frmFigures.moveCursor;
                            break;
                        }
                    case STEP_6:
                        {
                            m_frmHardware.Show();
                            isMoveCursor = m_frmHardware.moveCursor;
                            break;
                        }
                    case STEP_7:
                        {
                            m_frmTool.Show();
                            isMoveCursor = m_frmTool.moveCursor;
                            break;
                        }
                    case STEP_8:
                        {
                            m_frmNotes.Show();
                            isMoveCursor=m_frmNotes.moveCursor;
                            break;
                        }
                    case STEP_9:
                        {
                            m_frmConditions.Show();
                            isMoveCursor = m_frmConditions.moveCursor;
                            break;
                        }
                    case STEP_10:
                        {
                            m_frmExecuting1.Show();
                            isMoveCursor = m_frmExecuting1.moveCursor;
                            break;
                        }
                    case STEP_11:
                        {
                            m_frmFinish.Show();
                            isMoveCursor = m_frmFinish.moveCursor;
                            break;
                        }
                    // This works the same as the ORDER_HERMITCRAB path, but the general sequence has
                    // 11 steps, so 12 and above end the run here.
                    default:
                        {
                            stepCount = STEP_END;
                            Application.Exit();
                            break;
                        }
                }
            }

            // Skipped once the run is ending, so neither the counter nor the title changes after
            // Application.Exit has been called.
            if (stepCount != STEP_END )
            {
                // 画面表示用カウンタ
                if (Number > 0)
                {
                    // The title shows count, not stepCount, through the STEP_NUMBER resource
                    // format, so a two-step jump still reads as only one screen further on.
                    count++;
                }
                else
                {
                    // A Number of zero also lands here and lowers count, even though stepCount
                    // stays put and the same screen is shown again.
                    count--;
                }

                // メッセージ本文設定（○/１０ 処理）
                this.Text = string.Format(Sydemex.Properties.Resources.STEP_NUMBER, count);

                // フォーカスセット
                if (isMoveCursor)
                {
                    // Left, Top, Width and Height are the window's outer bounds in screen
                    // coordinates. A window at Left 100 and Top 50 with Width 500 and Height 360
                    // puts the pointer at (350, 290): centred across and two thirds of the way
                    // down.
                    Cursor.Position = new Point(this.Left + this.Width / 2, this.Top + this.Height * 2 / 3);
                }
            }

        } // End ShowForm()
        
    } // End class
    
} // End namespace
