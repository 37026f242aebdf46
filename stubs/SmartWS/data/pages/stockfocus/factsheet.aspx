<html>
<head><title>Fact Sheet {focus_symbol}</title></head>
<body>
<h1>Fact Sheet: {focus_symbol}</h1>
<p>The company at a glance.</p>
<table>
{factsheet}</table>
</body>
</html>
