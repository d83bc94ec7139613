Option Strict Off
Option Explicit On
''' <summary>
''' Minimises UserFunc over 1-based arrays of n values; index 0 of every array is never used.
''' </summary>
Class NelderMead
	' ********************************************************************
	'       SUBROUTINE NMSOLV( X,F)
	' PURPOSE:
	'   SUBROUTINE TO EVALUATE THE FUNCTION F FOR A GIVEN VECTOR X
	'   MUST BE CODED BY THE USER
	' PARAMETERS
	'    X    - ARRAY OF INDEPENDENT VARIABLES
	'    F    - THE FUNCTION VALUE   (OUT )
	'***********************************************************************
	'  SUBROUTINE NELMED( X, N,F, ITERS, CONV, RESTARTS, DebugMSG)
	' PARMETER LIST:
	'   X:=      ARRAY OF DIMENSION N
	'             - ON INPUT, CONTAINING THE INITIAL ESTIMATES
	'             - ON OUTPUT, CONTAINING THE ESTIMATES TO THE
	'              MINIMUM POINT
	'    N       - DIMENSION OF THE PROBLEM AND THE CORRESPONDING
	'             ARRAYS
	'    F       - ON OUTPUT, CONTAINS THE FUNCTION VALUE AT THE
	'             ESTIMATED MINIMUM POINT
	'    ITERS   - ON INPUT, CONTAINS THE MAXIMUM FUNCTION EVALUATIONS
	'             ALLOWED
	'             - ON OUTPUT, CONTAINS THE ACTUAL NUMBER OF FUNCTION EVALS
	'             MADE BY ROUTINE
	'    H       - REAL, SPECIFIES THE SCALE FOR INITIAL SIMPLEX.
	'              LENGTH OF THE EDGE IN DIRECTION J IS SET TO
	'              H TIMES THE INITIAL COORDINATE IN THAT DIRECTION
	'             IF THAT COORDINATE IS NON-ZERO.  OTHERWISE,
	'             THE EDGE LENGTH IS SET TO A DEFAULT VALUE.
	'              A PROPERTY OF NELDER-MEAD SIMPLEX SEARCH IS
	'             THAT THE SIMPLEX TENDS TO EXPAND AND CONTRACT
	'              IN RESPONSE TO THE LOCAL FUNCTION BEHAVIOR.
	'             POSSIBLY MODIFYING H FOR A PARTICULAR PROBLEM
	'             WILL EXPEDITE CONVERGENCE TO MINIMUM IF NELMED
	'             ENCOUNTERS DIFFICULTY.
	'     RESTARTS cnt number of automated restarts
	'     EPS       - INPUT, REAL, TERMINATION CRITERION, PERMITS EXIT
	'              FROM LOOP WHEN
	'              (FUNC - F(X) )/(1+ABS(F(X)))
	'              IS LESS THAN EPS.
	'              A SUITABLE VALUE FOR EPS IS PROBLEM SPECIFIC
	'     DebugMSG =TRUE MESSAGE BOXES AT EACH STEP
	' ************************************************************************
    Public UserFunc As Object  ' User class to be minimized
    Public ALPHA As Double
    Public BETA As Double
    Public GAMMA As Double
    Public errTol As Double
    Public iters As Integer
    Public iter As Integer
    Public H As Double ' initial scaling factor use 10% of magnitude of first guess
    Public FXC As Double
    Public DebugMSG As Boolean ' Debug info
    Public Restarts As Integer ' AutoRestart max

    Private Sub NSolv(ByRef X() As Double, ByRef F As Double)
        ' UserFunc is late-bound and must offer Evaluate(X, F) that writes the function value at X
        ' into F.
        UserFunc.Evaluate(X, F)
    End Sub
    Public Function Evaluate(ByRef A() As Double, ByRef n As Integer) As Boolean
        'Evaluates the Minimum An = f(x) by local Simplex search
        '                                                 by Nelder and Mead

        'FXC is calculated Minima vale and X values are passed into A
        'A initial guess of X on input
        Dim X(,) As Double
        Dim F() As Double
        Dim I, j, M, MSG, MSP, MSP1, FC, KK, RSTCT, NFM As Integer
        Dim CHK, LOCCHK As Boolean
        '  NLOW    - THE INDEX OF THE VERTEX OFTHE SIMPLEX HAVING THE
        '            LOWEST FUNCTION VALUE.
        '   NHY    - THE INDEX OF THE VERTEX OF THE SIMPLEX HAVING
        '            HIGHEST FUNCTION VALUE
        'DEFINITIONS OF SOME IMPORTANT VARIABLES IN THE PROGRAM
        ' X(I,J) DENOTES THE COORDINATE M AT THE VERTEX I OF THE
        ' SIMPLEX.
        '                THUS,
        '         F(I)=F( X(I,1), X(I,2),...,X(I,N) )
        ReDim X(n + 4, n)
        ReDim F(n + 4)
        NFM = 0
        iter = 0
        CHK = True
        ' Runs Restarts+1 passes; each pass rebuilds the simplex around A, which holds the
        ' previous pass's best vertex.
        For RSTCT = 1 To Restarts + 1
            'loop  & Restart of Simplex
            NFM = NFM + iter
            If RSTCT > 1 And DebugMSG Then
            End If
            ' INITIALIZE Simplex BY GIVING SET  A
            ' AND COMPUTING FUNCTION VALUES AT A SET OF N+1 Trial Simplex
            '  set01  vertices
            ' set first linear independent directions from KT, 6.2.1 (3)
            For j = 1 To n
                X(1, j) = A(j)
            Next j
            M = n + 1
            MSP = n + 2
            MSP1 = n + 3
            FC = (n + 4)
            For I = 2 To M
                KK = I - 1
                For j = 1 To n
                    X(I, j) = X(1, j)
                    If KK <> j Then GoTo SKP1
                    If X(I, j) = 0 Then X(I, j) = H Else X(I, j) = X(I, j) * (1 + H)
SKP1:
                Next j
            Next I
            Func(1, M, X, F, n)
            '  order the vertices   Simplex
            Order(X, F, n)
            '   NELMED ALGORITHM ITERATIONS DONE HERE
            iter = 0
            ' From here on, vertex 1 is treated as the worst point and vertex M as the best.
            Do
                For j = 1 To n
                    X(MSP, j) = 0
                    For I = 2 To M
                        ' Centroid of vertices 2..M, which is every vertex except the worst, hence
                        ' the division by n.
                        X(MSP, j) = X(MSP, j) + X(I, j) / n
                    Next I
                    '        Reflection & expansion
                    X(MSP1, j) = X(MSP, j) * (1 + ALPHA) - ALPHA * X(1, j)
                Next j
                Func(MSP1, MSP1, X, F, n)
                If F(MSP1) >= F(M) Then GoTo SKIP5
                '       Reflection improves on F(M)...calculate contraction
                For j = 1 To n
                    ' With GAMMA=2 the point lies beyond the reflected one: 2*5 - 3 = 7.
                    X(FC, j) = GAMMA * X(MSP1, j) + (1 - GAMMA) * X(MSP, j)
                Next j
                Func(FC, FC, X, F, n)
                If F(FC) >= F(MSP1) Then GoTo SKIP2
                '       THE CONTRACTION PASSED. INSERT THE NEW VERTEX IN
                '       THE ORDER AND CONTINUE.
                Insert(FC, M, X, F, n)
                MSG = 1
                GoTo CHKTERM
SKIP2:
                'THE CONTRACTION FAILED. INSERT THE OLD
                'VERTEX IN THE ORDER AND CONTINUE
                Insert(MSP1, M, X, F, n)
                MSG = 2
                GoTo CHKTERM
SKIP5:
                '       CALCULATE LOCOCR NACTION
                LOCCHK = False
                ' Tests positions n down to 2; LOCCHK records whether the reflected point beat any
                ' of them.
                For KK = 2 To n
                    j = n + 2 - KK
                    If F(MSP1) >= F(j) Then GoTo SKIP3
                    Insert(MSP1, j, X, F, n)
                    MSG = 3
                    LOCCHK = True
                    Exit For
SKIP3:
                Next KK
                If LOCCHK Then GoTo CHKTERM
                '       COMES HERE IF REFLECTION GIVES A VALUE SMALLER
                '       THAN F(1). CONTINUE REFLECTION.

                If F(MSP1) < F(1) Then
                    ' Insert at position 1 overwrites the worst vertex in place without shifting.
                    Insert(MSP1, 1, X, F, n)
                End If

                '       CALCULATE CONTRACTED POINT
                For j = 1 To n
                    ' With BETA=0.5 the point sits midway between the worst vertex and the
                    ' centroid: 1 and 3 give 2.
                    X(FC, j) = BETA * X(1, j) + (1 - BETA) * X(MSP, j)
                Next j
                Func(FC, FC, X, F, n)
                If F(FC) >= F(1) Then GoTo SKIP6
                '      CONTRACTED POINT IS BETTER. INTRODUCE THE SAME
                '      INTO THE ORDER AND CONTINUE
                For KK = 2 To M + 1
                    j = M + 2 - KK
                    If F(FC) <= F(j) Then Exit For
                Next KK
                Insert(FC, j, X, F, n)
                MSG = 4
                GoTo CHKTERM
                '      THIS CASE IS IF CONTRACTION FAILS. REPLACE ALL
                '      POINTS BY AVERAGE POINTS AND CONTINUE.
SKIP6:
                ' Shrink: vertices 1..n move halfway towards the best vertex M, which stays put,
                ' so only rows 1..n are re-evaluated.
                For I = 1 To n
                    For j = 1 To n
                        X(I, j) = 0.5 * (X(I, j) + X(M, j))
                    Next j
                Next I
                Func(1, n, X, F, n)
                Order(X, F, n)
                MSG = 5
CHKTERM:
                ' Stops the pass once neighbouring vertices agree within errTol in every
                ' coordinate.
                If NMErr(MSG, X, n) Then Exit Do
                If iter >= iters Then
                    If DebugMSG Then
                    End If
                    ' Running out of iterations makes the result False only when it happens in the
                    ' last pass.
                    If RSTCT = Restarts + 1 Then
                        CHK = False
                    End If
                    Exit Do
                End If
                iter = iter + 1
            Loop
            '   FINAL SIMPLEX ORDER READY.CALCULATE AND PROPAGATE
            '   THE CENTROID
            Func(M, M, X, F, n) ' insure F(M) is good
            For j = 1 To n
                A(j) = X(M, j)
                If DebugMSG Then
                End If
            Next j
            ' FXC is the function value at the A handed back to the caller.
            NSolv(A, FXC)
            If DebugMSG Then
            End If
            'Loop for restart
        Next RSTCT
        ' Adds the iteration counts of earlier passes to the last one.
        iter = NFM + iter ' report all function evals
        Evaluate = CHK ' forces FXC to be the minima passed via A to calling program

    End Function
    Private Sub Func(ByRef INIT As Integer, ByRef IEND As Integer, ByRef X(,) As Double, ByRef F() As Double, ByRef n As Integer)
        ' Evaluates the function F at the INITth thru IENDth vertices of a polygon
        ' and  stores the function values in F.
        Dim XT() As Double
        Dim I, j As Integer

        ReDim XT(n)
        ' Each row is copied into XT because UserFunc takes a 1-D array; the value lands directly
        ' in F(I).
        For I = INIT To IEND
            For j = 1 To n
                XT(j) = X(I, j)
            Next j
            NSolv(XT, F(I))
        Next I

    End Sub
    Private Sub Insert(ByRef NHY As Integer, ByRef NLOW As Integer, ByRef X(,) As Double, ByRef F() As Double, ByRef n As Integer)
        ' Inserts the centroid at vertex NHY into the simplex at vertex NLOW
        ' by shifting the insertion in the present ordering to the left and
        ' right hand end of the ordering.
        Dim KK, j, MV As Integer

        If NLOW = 1 Then GoTo InsertEnd
        For KK = 2 To NLOW Step 1
            MV = KK - 1
            F(MV) = F(KK)
            For j = 1 To n
                X(MV, j) = X(KK, j)
            Next j
        Next KK
InsertEnd:
        '  RETURN IN INSERTION NODE SHIFT VERTEX
        F(NLOW) = F(NHY)
        For j = 1 To n
            X(NLOW, j) = X(NHY, j)
        Next j

    End Sub
    ''' <summary>
    ''' Rows of X are swapped together with F so that each vertex keeps its own function value.
    ''' </summary>
    Private Sub Order(ByRef X(,) As Double, ByRef F() As Double, ByRef n As Integer)
        'CCC THIS SUBROUTINE ORDERS A SET OF N+1 VERTICES IN THE N DIMENSIONAL
        'CCC SPACE BY THEIR FUNCTION VALUES.
        Dim KK, j, KU, KM, LM As Integer
        Dim X1() As Double
        Dim SS As Double

        ReDim X1(n)
        KU = n + 1
        For KK = 2 To KU
            KM = KK - 1
            For j = KK To KU
                If F(KM) > F(j) Then GoTo L80
                KM = j
L80:
            Next j
            LM = KK - 1

            For j = 1 To n
                X1(j) = X(LM, j)
                X(LM, j) = X(KM, j)
                X(KM, j) = X1(j)
            Next j
            SS = F(LM)
            F(LM) = F(KM)
            F(KM) = SS
        Next KK
    End Sub
    Private Function NMErr(ByRef MSG As Integer, ByRef X(,) As Double, ByRef n As Integer) As Boolean
        Dim I, j As Integer

        NMErr = False
        Select Case MSG
            Case 1
                If DebugMSG Then
                End If

            Case 2
                If DebugMSG Then
                End If

            Case 3
                If DebugMSG Then
                End If

            Case 4
                If DebugMSG Then
                End If

            Case 5
                If DebugMSG Then
                End If
        End Select
        For j = 1 To n
            For I = 1 To n
                If Math.Abs(1 - (X(I + 1, j) / IIf(X(I, j) = 0, 0.0000000001, X(I, j)))) >= errTol Then
                    Exit Function
                End If
            Next I
        Next j
        NMErr = True
    End Function
    ''' <summary>
    ''' UserFunc has no default and must be set before Evaluate is called.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        ' Specify default values
        ALPHA = 1
        BETA = 0.5
        GAMMA = 2
        errTol = 0.00001
        iters = 100
        H = 0.001
        Restarts = 0
        DebugMSG = False
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
