' Builds the home form's left navigation sidebar: a gradient panel holding a DevExpress
' AccordionControl hamburger menu above a footer with the version and permission label and a web
' link. Every menu entry comes from AccItem, which passes its click action through
' RoleMenuPolicy.Gate and stores the result in the element's Tag and in the shared menuActions
' dictionary. AccGroup indents child items and records in _항목갈래 the first group each item title
' appeared under. BuildSidebar assigns sidePanel, footPanel, accCtl and recentEls, and
' ApplyMinimize does nothing until those are set. Once they are, it switches the panel between 66
' and 312 pixels and hides the footer and recent-history elements while collapsed.
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors

Namespace Forms
    Partial Public Class HomeForm
        Inherits EduXtraForm

        ' ── 사이드바 색상 팔레트 ────────────────────────────────────────────

        ' ── 최근 열어본 기능 (실행 이력) ────────

        ' =====================================================================
        '  사이드바 구축 (cSideTop/cSideBot 팔레트 사용)
        '  메뉴 + 푸터(권한 표시 + 버전 + 외부링크)
        ' =====================================================================


        Private Function BuildSidebar() As PanelControl
            ' ── 사이드바(내비게이션만) ────────────────────────────────────
            Dim side = GradPanel(cSideTop, cSideBot)

            ' The footer is docked to the bottom before the accordion is docked Fill, and it is
            ' added to the side panel afterwards. The menu therefore takes whatever height remains
            ' above these 40 pixels.
            Dim footPnl = ClearPanel()
            footPnl.Dock = DockStyle.Bottom
            footPnl.Height = 40
            ' 권한 표시
            Dim lblUser = Lbl(AppSettings.MyVerDate & " · 권한 " & AppSettings.사용권한표시(), MF(8, False), Color.FromArgb(210, 228, 244), ContentAlignment.MiddleLeft)
            lblUser.AutoSizeMode = LabelAutoSizeMode.Horizontal          ' 내용에 맞춰 너비 자동
            ' The label occupies y 3 to 19, so the link placed at y 20 sits directly under it
            ' inside the 40-pixel footer.
            lblUser.SetBounds(20, 3, 292, 16)                             ' 좌표 직접 지정
            footPnl.Controls.Add(lblUser)

            ' 외부 링크 버튼 - LinkLabel 기반
            Dim lnkHome As New LinkLabel()
            lnkHome.Text = "www.schoolplanner.example"
            lnkHome.Font = New Font("맑은 고딕", 8.0F)
            lnkHome.LinkColor = Color.FromArgb(222, 240, 252)         ' 밝은 연하늘
            lnkHome.ActiveLinkColor = Color.White
            lnkHome.LinkBehavior = LinkBehavior.HoverUnderline          ' 호버 시 밑줄만
            lnkHome.BackColor = Color.Transparent                       ' 사이드바 배경과 동일
            lnkHome.AutoSize = True
            lnkHome.Location = New Point(20, 20)                        ' lblUser 바로 아래
            ' Any failure to open the browser is swallowed, so a click never raises an error
            ' dialog from the sidebar.
            AddHandler lnkHome.LinkClicked, Sub(s, e)
                                                Try : Process.Start(New ProcessStartInfo("http://schoolplanner.example") With {.UseShellExecute = True}) : Catch : End Try
                                            End Sub
            footPnl.Controls.Add(lnkHome)

            Dim acc = New AccordionControl()
            ' The accordion is kept in accSide here and again in accCtl near the end, so both
            ' fields refer to the same control.
            accSide = acc
            acc.Dock = DockStyle.Fill
            acc.ViewType = AccordionControlViewType.HamburgerMenu
            acc.ScrollBarMode = ScrollBarMode.Touch
            acc.OptionsMinimizing.AllowMinimizing = True
            ' The accordion's own widths are 56 collapsed and 312 expanded. ApplyMinimize sizes
            ' the surrounding panel to 66 or 312, which leaves 10 extra pixels around the
            ' collapsed strip.
            acc.OptionsMinimizing.MinimizedWidth = 56
            acc.OptionsMinimizing.NormalWidth = 312
            ' The sidebar starts collapsed. LANLENIX_MIN sets the same state again further down.
            acc.OptionsMinimizing.State = DevExpress.XtraBars.Navigation.AccordionControlState.Minimized

            ' ▼ 학년초 설정 (1학기 개학 전 처리해야 하는 초기 세팅)
            Dim grpNewYear = AccGroup("학년초 설정",
                AccItem("학사일정", Sub() LaunchForm(Of HaksaForm)),
                AccItem("시간배당", Sub() LaunchForm(Of SiganpyoAdjustForm)),
                AccItem("관련영역", Sub() LaunchForm(Of RelatedAreaForm)),
                AccItem("학교전체행사", Sub() LaunchForm(Of HangsaAllForm)),
                AccItem("비교과행사", Sub() LaunchForm(Of BigyoHangsaForm)),
                AccItem("학반/전담/비교과", Sub() LaunchForm(Of SchoolClassForm)),
                AccItem("특별실 등록", Sub() LaunchForm(Of SpecialRoomForm)),
                AccItem("학급 시정표", Sub() LaunchForm(Of SijeongForm)),
                AccItem("전담/비교과 시간배당", Sub() LaunchForm(Of JeondamTeacherPoolForm)),
                AccItem("전담 주당배당", Sub() LaunchForm(Of JeondamWeeklyAllocForm)),
                AccItem("특별실 배정", Sub() LaunchForm(Of SpecialRoomAssignForm)),
                AccItem("보결 계획", Sub() LaunchForm(Of BogyeolForm)),
                AccItem("학교 전체 공유", Sub() LaunchForm(Of SchoolShareForm)),
                AccItem("특별실 / 전담", Sub() LaunchTukExe()),
                AccItem("업무부서", Sub() LaunchForm(Of DeptInputForm)),
                AccItem("검인정", Sub() LaunchForm(Of TextbookSelectForm)))
            ' Groups are created expanded by AccGroup, so each group that should start closed has
            ' to be collapsed explicitly, as here.
            grpNewYear.Expanded = False   ' 평소 접어둠

            ' 공휴일 관리 단축 키워드 등록 (메뉴 검색 시 "공휴일"로 즉시 검색 가능)
            menuActions("공휴일") = Sub() LaunchForm(Of HaksaForm)
            ' These keywords are written straight into menuActions without AccItem, so no sidebar
            ' element exists for them. They only serve searches and favourites. Later AccItem
            ' calls with the same trimmed text overwrite them; 실시간 적용 종합 is replaced this way a
            ' few lines below.
            menuActions("전체학반설정") = Sub() LaunchForm(Of SchoolClassForm)
            menuActions("실시간 적용 종합") = Sub() LaunchForm(Of RealtimeShareHubForm)

            ' ▼ 시간표 관련
            Dim grpSiganpyo = AccGroup("시간표",
                AccItem("기본시간표", Sub()
                                  ' The role check runs at click time, not when the menu is built,
                                  ' so the form that opens follows the current value of
                                  ' AppSettings.Is전담().
                                  If AppSettings.Is전담() Then
                                      LaunchForm(Of JeondamBasicTukForm)()
                                  Else
                                      LaunchForm(Of BasicTimetableForm)()
                                  End If
                              End Sub),
                AccItem("연간시간표", Sub()
                                  If AppSettings.Is전담() Then
                                      LaunchForm(Of JeondamYearTimetableForm)()
                                  Else
                                      LaunchForm(Of YearTimetableForm)()
                                  End If
                              End Sub),
                AccItem("전체시간표 한눈에보기", Sub() LaunchForm(Of SchoolAllTimetableForm)()))
            grpSiganpyo.Expanded = False   ' 평소 접어둠 (학년초 지나면 거의 안 봄)

            ' ▼ 시간표 / 교육과정 항목
            Dim itemCurriculumEdit = AccItem("교육과정 편집",
                Sub()
                    If AppSettings.Is전담() Then
                        LaunchForm(Of JeondamCurriculumForm)()
                    Else
                        LaunchForm(Of EduCurriculumEditForm)()
                    End If
                End Sub)
            Dim itemRelatedAreaEdit = AccItem("관련영역 편집", Sub() LaunchForm(Of RelatedAreaMapperForm))
            Dim itemOutput = AccItem("출력",
                Sub()
                    ' For 전담 users this entry exports the 시수표 directly instead of opening the
                    ' output hub.
                    If AppSettings.Is전담() Then
                        ExportJeondamSisupyo()
                    Else
                        LaunchForm(Of OutputHubForm)()
                    End If
                End Sub)
            Dim itemHangsaGrade = AccItem("학년행사", Sub() LaunchForm(Of HangsaGradeForm)())
            Dim itemWeekly = AccItem("주간학습안내", Sub() LaunchWeekly())
            Dim itemTodayLesson = AccItem("오늘수업",
                Sub()
                    ' The click action is kept as a lambda so Launch오늘수업 runs only when clicked,
                    ' after passing the role gate in AccItem.
                    Launch오늘수업()
                End Sub)

            Dim itemNoticeAdmin = AccItem("공지 관리", Sub() LaunchForm(Of NoticeAdminForm))
            Dim itemDataManage = AccItem("자료관리", Sub() LaunchForm(Of DataManageForm))
            ' 실시간 적용 종합 (공통 — 전 학교)
            Dim itemRealtimeShare = AccItem("실시간 적용 종합", Sub() LaunchForm(Of RealtimeShareHubForm))
            ' 수동 업데이트 (본사/학교 권한 무관 공통 도구)
            Dim itemForceUpdate = AccItem("수동 업데이트", Sub() Services.UpdateService.ForceUpdate())
            ' These stay Nothing unless the user is HQ. Later steps add them to the menu and give
            ' them icons only when they are not Nothing.
            Dim itemOriginal As AccordionControlElement = Nothing
            Dim itemPubMaster As AccordionControlElement = Nothing
            Dim itemChasiLink As AccordionControlElement = Nothing
            If AppSettings.IsHQ() Then
                itemOriginal = AccItem("원본관리", Sub() LaunchForm(Of OriginalManagerForm))
                ' 2026-05-09 검인정 원본·매핑 구축 창구 (본사 전용)
                itemPubMaster = AccItem("검인정도서관리", Sub() LaunchForm(Of PubMasterManageForm))
                ' 2026-05-23 차시링크 (본사 전용 관리 화면)
                itemChasiLink = AccItem("차시링크", Sub() LaunchForm(Of ChasiLinkForm))
            End If

            ' ▼ 전면 테스트 메뉴 (지금 작업 중인 폼 모음)
            Dim grpTest = AccGroup("전체 메뉴 (작업중·임시)",
                AccItem("학사/공휴", Sub() LaunchForm(Of HaksaForm)),
                AccItem("학사일정 현황", Sub() LaunchForm(Of HaksaDashboardForm)),
                AccItem("시간배당", Sub() LaunchForm(Of SiganpyoAdjustForm)),
                AccItem("관련영역설정", Sub() LaunchForm(Of RelatedAreaForm)),
                AccItem("학교전체행사", Sub() LaunchForm(Of HangsaAllForm)),
                AccItem("비교과행사", Sub() LaunchForm(Of BigyoHangsaForm)),
                AccItem("학반/전담/비교과", Sub() LaunchForm(Of SchoolClassForm)),
                AccItem("특별실 등록", Sub() LaunchForm(Of SpecialRoomForm)),
                AccItem("학급 시정표", Sub() LaunchForm(Of SijeongForm)),
                AccItem("전담/비교과 시간배당", Sub() LaunchForm(Of JeondamTeacherPoolForm)),
                AccItem("전담 주당배당", Sub() LaunchForm(Of JeondamWeeklyAllocForm)),
                AccItem("특별실 배정", Sub() LaunchForm(Of SpecialRoomAssignForm)),
                AccItem("학교 전체 공유", Sub() LaunchForm(Of SchoolShareForm)),
                AccItem("실시간 적용 종합", Sub() LaunchForm(Of RealtimeShareHubForm)),
                AccItem("검인정교과서", Sub() LaunchForm(Of TextbookSelectForm)),
                AccItem("업무부서", Sub() LaunchForm(Of DeptInputForm)),
                AccItem("자료관리", Sub() LaunchForm(Of DataManageForm)),
                AccItem("업데이트 확인", Sub() Services.UpdateService.CheckAndAsk()),
                AccItem("수동 업데이트", Sub() Services.UpdateService.ForceUpdate()),
                AccItem("디자인 샘플", Sub() LaunchForm(Of DesignSampleForm)),
                AccItem("학년행사", Sub() LaunchForm(Of HangsaGradeForm)),
                AccItem("연간시수", Sub() LaunchForm(Of AnnualHoursForm)),
                AccItem("전담기본시간표", Sub() LaunchForm(Of JeondamBasicTukForm)),
                AccItem("전담연간시간표", Sub() LaunchForm(Of JeondamYearTimetableForm)),
                AccItem("전담교육과정편집", Sub() LaunchForm(Of JeondamCurriculumForm)),
                AccItem("전담시수표", Sub() ExportJeondamSisupyo()),
                AccItem("전담주간학습안내", Sub() LaunchForm(Of WeeklyJeondamForm)),
                AccItem("기본시간표", Sub()
                                   If AppSettings.Is전담() Then
                                       LaunchForm(Of JeondamBasicTukForm)()
                                   Else
                                       LaunchForm(Of BasicTimetableForm)()
                                   End If
                               End Sub),
                AccItem("연간시간표", Sub()
                                   If AppSettings.Is전담() Then
                                       LaunchForm(Of JeondamYearTimetableForm)()
                                   Else
                                       LaunchForm(Of YearTimetableForm)()
                                   End If
                               End Sub),
                AccItem("교육과정편집", Sub()
                                   If AppSettings.Is전담() Then
                                       LaunchForm(Of JeondamCurriculumForm)()
                                   Else
                                       LaunchForm(Of EduCurriculumEditForm)()
                                   End If
                               End Sub),
                AccItem("시수표", Sub()
                                    If AppSettings.Is전담() Then
                                        ExportJeondamSisupyo()
                                    Else
                                        LaunchForm(Of SisupyoForm)()
                                    End If
                                End Sub),
                AccItem("진도표", Sub() LaunchForm(Of TallallForm)),
                AccItem("전과목", Sub() LaunchForm(Of AllSubjectForm)),
                AccItem("주간학습안내", Sub() LaunchWeekly()))
            ' Many titles in this test group repeat those in other groups. For each repeated
            ' title, menuActions keeps the action registered last, while _항목갈래 keeps the group
            ' registered first.
            grpTest.Expanded = False   ' 평소 접어둠

            ' ▼ 시작화면으로 나가기 (현재 창들을 닫고 프로그램을 다시 시작)
            Dim itemLogout = AccItem("시작화면으로 나가기", Sub()
                ' 열려 있는 자식 창 수 확인 → 알림 메시지에 포함
                Dim openedChildren = OpenedChildForms()
                ' The message grows in steps: the base sentence, then an optional line with the
                ' open-window count (for example 3 open children adds "열려 있는 창 3개를 닫습니다…"), then
                ' the question.
                Dim msg = "시작화면으로 나갑니다. 다시 로그인하게 됩니다." & Environment.NewLine
                If openedChildren.Count > 0 Then
                    msg &= "열려 있는 창 " & CStr(openedChildren.Count) & "개를 닫습니다(저장하지 않은 것이 있으면 물어봅니다)." & Environment.NewLine
                End If
                msg &= "계속하시겠습니까?"
                ' Any answer other than Yes, including closing the dialog, leaves the application
                ' untouched.
                If Utils.EduMsg.Show(msg,
                                     "시작화면으로 나가기",
                                     System.Windows.Forms.MessageBoxButtons.YesNo,
                                     System.Windows.Forms.MessageBoxIcon.Question) <> DialogResult.Yes Then Return
                ' 열린 자식 폼을 닫다가 사용자가 "취소"하면 아무것도 하지 않고 종료
                If Not CloseOpenedForms() Then Return

                ' 로그아웃 → 프로세스 자체를 다시 시작해 프로그램을 껐다 켠 것과 같은 상태로 만든다.
                Try
                    ' The restart launches the same executable from the startup folder, so
                    ' relative paths resolve the same way as on a normal launch.
                    Dim psi = New System.Diagnostics.ProcessStartInfo(System.Windows.Forms.Application.ExecutablePath)
                    ' ProcessStartInfo.EnvironmentVariables only takes effect with UseShellExecute
                    ' off. Turning it on would make Process.Start fail and drop into the fallback
                    ' launch.
                    psi.UseShellExecute = False
                    psi.WorkingDirectory = System.Windows.Forms.Application.StartupPath
                    ' The child process inherits this flag; the code that reads it at startup is
                    ' elsewhere.
                    psi.EnvironmentVariables("LANLENIX_RESTART") = "1"   ' 재시작 표시

                    ' 메인창이 놓인 화면의 경계를 환경변수로 넘겨 재시작 후에도 같은 화면에 띄운다.
                    Try
                        ' Screen.FromControl returns the monitor holding most of the form. Bounds
                        ' is the full monitor rectangle, not its working area.
                        Dim wa = System.Windows.Forms.Screen.FromControl(Me).Bounds
                        ' The bounds are sent as pipe-separated text; a monitor at X 1920, Y 0,
                        ' 1920 by 1080 becomes "1920|0|1920|1080". If reading the screen fails,
                        ' the variable is simply left out and the restart still goes ahead.
                        psi.EnvironmentVariables("LANLENIX_RESTART_SCREEN") =
                            wa.X & "|" & wa.Y & "|" & wa.Width & "|" & wa.Height
                    Catch
                    End Try

                    Process.Start(psi)
                Catch
                    ' 새 프로세스 실행 실패 — 기본 옵션으로 한 번 더 실행 시도
                    Try
                        ' This fallback starts the program without LANLENIX_RESTART or the screen
                        ' bounds, so it behaves like a plain launch.
                        System.Diagnostics.Process.Start(System.Windows.Forms.Application.ExecutablePath)
                    Catch
                    End Try
                End Try

                ' The current form closes whether or not either launch attempt succeeded.
                Me.Close()
            End Sub)

            ' ▼ 학반·학기 변경 (자주 사용하는 기능)
            Dim itemHakban = AccItem("학반·학기 변경", Sub() ChangeHakban())

            ' ▼ 그 밖의 기능 (사용 빈도 낮은 항목 묶음)
            Dim extras = New List(Of AccordionControlElement) From {
                AccItem("학사일정 현황", Sub() LaunchForm(Of HaksaDashboardForm)),
                AccItem("연간시수", Sub() LaunchForm(Of AnnualHoursForm)),
                AccItem("진도표", Sub() LaunchForm(Of TallallForm)),
                AccItem("전과목", Sub() LaunchForm(Of AllSubjectForm)),
                AccItem("실시간 적용 종합", Sub() LaunchForm(Of RealtimeShareHubForm)),
                AccItem("전담기본시간표", Sub() LaunchForm(Of JeondamBasicTukForm)),
                AccItem("전담연간시간표", Sub() LaunchForm(Of JeondamYearTimetableForm)),
                AccItem("전담교육과정편집", Sub() LaunchForm(Of JeondamCurriculumForm)),
                AccItem("전담주간학습안내", Sub() LaunchForm(Of WeeklyJeondamForm)),
                AccItem("업데이트 확인", Sub() Services.UpdateService.CheckAndAsk())
            }
            ' If filtering throws, the Catch leaves extras as it stood at that point, and the
            ' group is still built from it.
            Try
                ' 2026-05-08 비교과만 돌릴 때 사이드바 "그 밖의 기능"에서
                ' 전담 4개 메뉴(전담기본시간표 / 전담연간시간표 / 전담교육과정편집 /
                ' 전담주간학습안내) 제거. 전담·본사 사용자는 그대로.
                Dim AllowedMenuTitles = New List(Of String) From {
                    "전담기본시간표", "전담연간시간표", "전담교육과정편집", "전담주간학습안내"
                }
                ' Titles are removed for 비교과 users and for users who are neither 전담 nor HQ. They
                ' stay only when the user is not 비교과 and is 전담 or HQ; a 비교과 user who is also HQ
                ' still loses them. Matching uses the raw element text, which AccItem left
                ' unindented.
                If AppSettings.Is비교과() Then
                    extras.RemoveAll(Function(e)
                                         ' A Nothing element maps to an empty string, which
                                         ' matches no title, so it is kept.
                                         Dim t = If(e Is Nothing, "", e.Text)
                                         Return AllowedMenuTitles.Contains(t)
                                     End Function)
                ElseIf Not AppSettings.Is전담() AndAlso Not AppSettings.IsHQ() Then
                    ' 비교과 단독도 아니고 전담도 아닌 학교(일반 학교/디폴트): 전담 4개 메뉴 제거
                    extras.RemoveAll(Function(e)
                                         Dim t = If(e Is Nothing, "", e.Text)
                                         Return AllowedMenuTitles.Contains(t)
                                     End Function)
                End If
            Catch
            End Try
            ' The group is built only after filtering, so the removed items are never indented or
            ' recorded in _항목갈래 under this group.
            Dim grpExtras = AccGroup("그 밖의 기능", extras.ToArray())
            grpExtras.Expanded = False

            ' ▼ 최근 실행 이력 기능 ("기록 보기" 메뉴 아이템)
            Dim itemHistoryView = AccItem("기록 보기", Sub() ShowWorkHistory())

            ' ===== menuActions 등록 (Ctrl+K 검색 및 AddFav에서 사용) =====
            menuActions("학년초 설정 메뉴") = Sub() LaunchForm(Of HaksaMenuForm)
            menuActions("학사/공휴/기타 메뉴") = Sub() LaunchForm(Of HaksaMenuForm)
            ' This registration opens the 오류보고 window in its 질문 mode and has no sidebar element of
            ' its own.
            menuActions("질문/답변") = Sub() Open오류보고("질문")

            Dim itemRemote = AccItem("원격지원", Sub() LaunchRemoteSupport())
            ' The year is read once here and captured by both lambdas below, so later changes to
            ' AppSettings.gYear do not reach these two menu items.
            Dim Suffix = AppSettings.gYear
            ' The message call runs on a thread-pool task, not the UI thread, so the click returns
            ' immediately.
            Dim itemBj = AccItem("평가", Sub() Task.Run(Sub() Msg.KeyMsg(Suffix)))
            Dim itemMun = AccItem("내문장관리", Sub() ShowMunjangFromHome())
            Dim itemGyomu = AccItem("교무수첩", Sub() Task.Run(Sub() Msg.DevInquiry(Suffix)))
            Dim itemHomepage = AccItem("홈페이지", Sub()
                                                    Try
                                                        Process.Start(New ProcessStartInfo("http://schoolplanner-home.example") With {.UseShellExecute = True})
                                                    Catch
                                                    End Try
                                                End Sub)

            ' Element order in this list is the order shown in the menu: logout first, then the
            ' main groups and items, the four tool items, any HQ-only items, and the
            ' recent-history elements last.
            Dim allElements As New List(Of AccordionControlElement)
            ' 요청: "시작화면으로 나가기"를 맨 위로
            allElements.Add(itemLogout)
            allElements.AddRange({grpNewYear, grpSiganpyo, itemCurriculumEdit, itemRelatedAreaEdit, itemHangsaGrade, itemWeekly, itemTodayLesson, itemOutput,
                                  itemHakban, itemDataManage, itemNoticeAdmin, itemRealtimeShare, grpExtras, itemHistoryView, itemRemote, itemForceUpdate, grpTest})
            allElements.Add(itemBj)
            allElements.Add(itemMun)
            allElements.Add(itemGyomu)
            allElements.Add(itemHomepage)
            ' 본사 전용: 원본관리 / 차시링크 / 검인정도서관리
            If itemOriginal IsNot Nothing Then allElements.Add(itemOriginal)
            If itemChasiLink IsNot Nothing Then allElements.Add(itemChasiLink)
            If itemPubMaster IsNot Nothing Then allElements.Add(itemPubMaster)

            ' ▼ Recent 요소 목록 확정 후 allElements에 추가
            Dim recentList = BuildHistoryElements()
            ' recentEls is cleared and refilled rather than reassigned, so it always holds exactly
            ' the elements just added to the accordion. 접힘일때이력숨기기 walks this list.
            recentEls.Clear()
            recentEls.AddRange(recentList)
            allElements.AddRange(recentList)   ' 초기 로드 시 Recent 섹션 추가

            ' Icons are assigned after the elements are added to the accordion; elements not
            ' passed to SetSvg keep no image.
            acc.Elements.AddRange(allElements.ToArray())

            ' ▼ 사이드바 메뉴 아이콘 (DevExpress outlook inspired 스타일)
            SetSvg(itemLogout, "svgimages/xaf/action_exit.svg")
            SetSvg(itemRemote, "svgimages/outlook%20inspired/support.svg")
            SetSvg(itemForceUpdate, "svgimages/icon%20builder/actions_refresh.svg")
            SetSvg(itemBj, "svgimages/icon%20builder/actions_rating.svg")
            SetSvg(itemMun, "svgimages/icon%20builder/actions_comment.svg")
            SetSvg(itemGyomu, "svgimages/icon%20builder/actions_book.svg")
            SetSvg(itemHomepage, "svgimages/icon%20builder/actions_home.svg")
            ' 그 밖의 기능 + 학반·학기 변경 + 기록 보기 아이콘
            SetSvg(itemHakban, "svgimages/dashboards/convertto.svg")     ' 학반·학기 변경
            ' Only the item, group and tool entries named here get icons; the groups built by
            ' AccGroup apart from 그 밖의 기능 are left without one.
            SetSvg(itemHistoryView, "svgimages/scheduling/recurrence.svg")  ' 기록 보기
            SetSvg(grpExtras, "svgimages/spreadsheet/group.svg")        ' 그룹: 그 밖의 기능
            ' 본사 전용 항목 아이콘
            If itemOriginal IsNot Nothing Then SetSvg(itemOriginal, "svgimages/icon%20builder/actions_database.svg")
            If itemPubMaster IsNot Nothing Then SetSvg(itemPubMaster, "svgimages/icon%20builder/actions_bookmark.svg")

            ' One handler serves every element. The per-item action it can use is the gated Action
            ' that AccItem stored in Tag.
            AddHandler acc.ElementClick, AddressOf OnAccClick
            ' When the variable is set to exactly "1" the collapsed state is applied again; any
            ' other value keeps the state set earlier.
            If Environment.GetEnvironmentVariable("LANLENIX_MIN") = "1" Then acc.OptionsMinimizing.State = DevExpress.XtraBars.Navigation.AccordionControlState.Minimized

            ' ─────────────────────────────────────────────────────────────
            ' 레이아웃: 사이드바 패널(그라디언트)에 메뉴 + 푸터 배치
            ' ─────────────────────────────────────────────────────────────
            side.Controls.Add(acc)
            side.Controls.Add(footPnl)
            ' These fields are what ApplyMinimize checks. headPanel is cleared here, so its
            ' visibility line there acts only if something else assigns it later.
            sidePanel = side
            headPanel = Nothing
            footPanel = footPnl
            accCtl = acc

            ' 메뉴 접힘 상태를 주기적으로 반영
            Dim miniTimer As New Timer With {.Interval = 120}
            ' The timer fires every 120 ms for as long as the form runs and calls RequestMinimize
            ' each time. The accordion state is therefore re-read by polling rather than through a
            ' state-change event.
            AddHandler miniTimer.Tick, AddressOf RequestMinimize
            miniTimer.Start()

            Return side
        End Function

        ' 메뉴 접힘 상태에 맞춰 사이드바 폭과 헤더/푸터 표시를 조정
        Private Sub ApplyMinimize()
            ' Before BuildSidebar has run, or after the panel is disposed, the call does nothing.
            If sidePanel Is Nothing OrElse accCtl Is Nothing OrElse sidePanel.IsDisposed Then Return
            Dim mini As Boolean = accCtl.OptionsMinimizing.State = AccordionControlState.Minimized
            접힘일때이력숨기기(mini)
            ' The collapsed width is 66, ten more than the accordion's MinimizedWidth of 56. The
            ' expanded width matches NormalWidth at 312.
            Dim targetWidth As Integer = If(mini, 66, 312)
            ' Header and footer visibility change only when the width actually changes. Repeated
            ' timer calls in the same state therefore leave the layout untouched.
            If sidePanel.Width <> targetWidth Then
                If headPanel IsNot Nothing Then headPanel.Visible = Not mini
                If footPanel IsNot Nothing Then footPanel.Visible = Not mini
                sidePanel.Width = targetWidth
            End If
        End Sub

        ' 접혔을 때는 최근 이력 항목을 숨김
        Private Sub 접힘일때이력숨기기(mini As Boolean)
            ' _이력숨김 remembers the last applied state, so each timer tick in the same state returns
            ' here without touching the elements.
            If _이력숨김 = mini Then Return
            ' If setting visibility throws, the flag is not updated, so the next call tries the
            ' whole list again.
            Try
                For Each el In recentEls
                    If el IsNot Nothing Then el.Visible = Not mini
                Next
                _이력숨김 = mini
            Catch
            End Try
        End Sub

        ' 메뉴 한 그룹 (섹션 제목 + 하위 항목들)
        '   그룹 제목: 10.5 Bold / 하위 항목: 10.5 Regular, 하위 항목 텍스트는 공백으로 들여쓰기
        Private Function AccGroup(text As String, ParamArray items As AccordionControlElement()) As AccordionControlElement
            Dim grp As New AccordionControlElement()
            grp.Style = ElementStyle.Group
            grp.Text = text
            grp.Hint = text
            ' New groups start expanded; callers collapse the ones that should start closed.
            grp.Expanded = True
            grp.Appearance.Normal.Font = MF(10.5F, True)
            grp.Appearance.Normal.Options.UseFont = True
            ' A group with no items is still returned, as an empty section header.
            If items IsNot Nothing AndAlso items.Length > 0 Then
                For Each it In items
                    ' Only leaf items are indented and recorded; a nested group element is added
                    ' as it is.
                    If it.Style = ElementStyle.Item Then
                        Try
                            Dim key = it.Text.Trim()
                            ' The key is the trimmed title. Only the first group that registers a
                            ' title keeps it, so "시간배당" maps to 학년초 설정, which is built before the
                            ' test group.
                            If key <> "" AndAlso Not _항목갈래.ContainsKey(key) Then _항목갈래(key) = text
                        Catch
                        End Try
                        ' Six leading spaces make the visible indent. Titles read later for
                        ' filtering or lookups must be trimmed to match keys registered before
                        ' this step.
                        it.Text = "      " & it.Text
                    End If
                Next
                ' Items are added in argument order, which is the order shown under the group.
                grp.Elements.AddRange(items)
            End If
            Return grp
        End Function

        ' 메뉴 항목 하나 (권한 정책을 거친 동작을 Tag와 menuActions에 등록)
        Private Function AccItem(text As String, Optional onClick As Action = Nothing) As AccordionControlElement
            Dim el As New AccordionControlElement()
            el.Style = ElementStyle.Item
            el.Text = text
            el.Hint = text
            el.Appearance.Normal.Font = MF(10.5F, False)
            el.Appearance.Normal.Options.UseFont = True
            ' The gate receives the raw title and the original action, and whatever it returns is
            ' what both the click and menuActions use.
            Dim gated As Action = Modules.RoleMenuPolicy.Gate(text, onClick)
            el.Tag = gated
            ' When the gate returns Nothing, the title is not added to menuActions. Otherwise the
            ' trimmed title overwrites any earlier action with the same text, so the last item
            ' built with a given title wins.
            If gated IsNot Nothing Then menuActions(text.Trim()) = gated
            Return el
        End Function

    End Class
End Namespace
