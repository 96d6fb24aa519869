;; Stand-in for the CAD host (not the real host): a small hatch pattern file written for the stand-in.
;; Each pattern is a "*NAME, description" line followed by its line families:
;; angle, x-origin,y-origin, delta-x,delta-y [, dash-1, dash-2, ...]
*SOLID, Solid fill
45, 0,0, 0,.125
*ANSI31, Single diagonal lines at 45 degrees
45, 0,0, 0,.125
*ANSI37, Diagonal crosshatch at 45 and 135 degrees
45, 0,0, 0,.125
135, 0,0, 0,.125
*BRICK, Staggered brick courses
0, 0,0, 0,.25
90, 0,0, .25,.25, .25,-.25
*DOTS, Rows of dots
0, 0,0, .03125,.0625, 0,-.0625
*LINE, Horizontal lines
0, 0,0, 0,.125
*NET, Square grid
0, 0,0, 0,.125
90, 0,0, 0,.125
