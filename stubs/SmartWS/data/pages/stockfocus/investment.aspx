<html>
<head><title>Investment {focus_symbol}</title></head>
<body>
<h1>Investment: {focus_symbol}</h1>
<p>The investment ratios on the price (the last trade, else the previous close).</p>
<table>
{investment}</table>
</body>
</html>
